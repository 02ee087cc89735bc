Imports Lorvonia.TTSessionLibrary

''' <summary>
''' Dialog that edits a question list's default template and can copy single settings onto every
''' existing question. Each "apply all" button changes the questions at once, and Cancel does not
''' undo it.
''' </summary>
Public Class frmUpdateQuestionListPreferences

#Region " Private Variables "
    ' Question List whose preferences are being updated 
    Private _questionList As ITTQuestionList = Nothing

    ' Flag specifying whether the updates have been executed
    Private _isChanged As Boolean = False
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Returns whether the form was cancelled or the updates were executed
    ''' </summary>
    ''' <returns>True: Updates were completed.
    '''          False: Cancellation or no action required</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsChanged() As Boolean
        Get
            ' True after Save or any apply-all click with a question list. False if Save
            ' ran with no question list set.
            Return _isChanged
        End Get
    End Property

    ''' <summary>
    ''' The Question List whose default template will be modified
    ''' </summary>
    ''' <remarks></remarks>
    Public Property QuestionList() As ITTQuestionList
        Get
            Return _questionList
        End Get
        Set(ByVal value As ITTQuestionList)
            _questionList = value
        End Set
    End Property
#End Region

#Region " Form Load "
    ''' <summary>
    ''' The font lists are filled before InitializeForm because selecting by item only finds items
    ''' already in the list. With no question list, the controls keep their designer state.
    ''' </summary>
    Private Sub frmUpdateQuestionListPreferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Initialize the comboboxes
        Me.PopulateFontComboboxes()

        ' Update the on-screen elements
        If Not IsNothing(_questionList) Then Me.InitializeForm(_questionList.BaseSession.Template)
    End Sub
#End Region

#Region " Main Functions "
    ''' <summary>
    ''' Populates the font comboboxes with items
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateFontComboboxes()
        Me.cboQuestionFont.Items.AddRange(TCSettings.GetFontFamilies())
        Me.cboQuestionFontSize.Items.AddRange(TCSettings.GetFontSizes())
        Me.cboAnswerFont.Items.AddRange(TCSettings.GetFontFamilies())
        Me.cboAnswerFontSize.Items.AddRange(TCSettings.GetFontSizes())
    End Sub

    ''' <summary>
    ''' Updates all the on-screen elements to set the values of the default
    ''' template for a question list
    ''' </summary>
    ''' <param name="template"></param>
    ''' <remarks></remarks>
    Private Sub InitializeForm(ByVal template As TTQuestionListTemplate)

        ' Initialize the form to reflect the questionList's template
        Select Case template.QuestionType
            ' These indexes follow the order of the cboQuestionType resource items. Keep them in
            ' step with the reverse mapping in UpdateQuestionListTemplate.
            Case TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
                cboQuestionType.SelectedIndex = 0
            Case TTQuestionListTemplate.TTExternalQuestionType.TrueFalse
                cboQuestionType.SelectedIndex = 1
            Case TTQuestionListTemplate.TTExternalQuestionType.NumericResponse
                cboQuestionType.SelectedIndex = 2
            Case TTQuestionListTemplate.TTExternalQuestionType.PriorityRanking
                cboQuestionType.SelectedIndex = 3
            Case TTQuestionListTemplate.TTExternalQuestionType.Essay
                cboQuestionType.SelectedIndex = 4
            Case TTQuestionListTemplate.TTExternalQuestionType.Matching
                cboQuestionType.SelectedIndex = 5
            Case TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
                cboQuestionType.SelectedIndex = 6
            Case TTQuestionListTemplate.TTExternalQuestionType.ShortAnswer
                cboQuestionType.SelectedIndex = 7
        End Select

        ' Selection matches on the item text, so the number must print exactly like one of the
        ' cboAnswers resource items.
        Me.cboAnswers.SelectedItem = template.NumberOfChoices.ToString

        Select Case template.BulletStyle
            Case TTBulletStyle.ALPHA_UPPER
                Me.cboBulletFormat.SelectedIndex = 0
            Case TTBulletStyle.ALPHA_LOWER
                Me.cboBulletFormat.SelectedIndex = 1
            Case TTBulletStyle.NUMERIC
                Me.cboBulletFormat.SelectedIndex = 2
            Case TTBulletStyle.NUMERIC_ZERO
                Me.cboBulletFormat.SelectedIndex = 3
        End Select

        Me.txtCorrectPointVal.Text = template.CorrectValue
        Me.txtIncorrectPointVal.Text = template.IncorrectValue

        ' The saved font name must exactly equal an entry from GetFontFamilies, otherwise no font
        ' gets selected.
        Me.cboQuestionFont.SelectedItem = template.QuestionFont
        ' Sizes are compared as strings, so GetFontSizes must return text formatted like
        ' Integer.ToString. The value is converted back to Integer on save.
        Me.cboQuestionFontSize.SelectedItem = template.QuestionFontSize.ToString
        Me.cboAnswerFont.SelectedItem = template.AnswerFont
        Me.cboAnswerFontSize.SelectedItem = template.AnswerFontSize.ToString

        Me.chkShowResults.Checked = template.ShowResults
        Me.chkUseCountdownTimers.Checked = template.CountdownTimer
        Me.txtCountdownSeconds.Text = template.CountdownTime
        Me.chkUseCorrectAnswerIndicators.Checked = template.CorrectAnswerIndicator

        ' With no grid, position 0 is still selected so that re-ticking the box shows a valid
        ' position.
        If template.ResponseGrid = TTQuestion.TTResponseGrid.NONE Then
            Me.chkShowResponseGrid.Checked = False
            Me.cboResponseGrid.SelectedIndex = 0
        Else
            Me.chkShowResponseGrid.Checked = True
            Select Case template.ResponseGrid
                Case TTQuestion.TTResponseGrid.TABLE
                    Me.cboResponseGrid.SelectedIndex = 0
                Case TTQuestion.TTResponseGrid.RESPONSE
                    Me.cboResponseGrid.SelectedIndex = 1
                Case TTQuestion.TTResponseGrid.NONRESPONSE
                    Me.cboResponseGrid.SelectedIndex = 2
            End Select
        End If
    End Sub
#End Region

#Region " Control Events "
    Private Sub chkShowResponseGrid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowResponseGrid.CheckedChanged
        ' The position only applies while the grid is shown.
        Me.cboResponseGrid.Enabled = Me.chkShowResponseGrid.Checked
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        ' Update the information for the actual question
        If Not IsNothing(_questionList) Then Me.UpdateQuestionListTemplate()

        ' OK is returned even without a question list. Callers should check IsChanged for whether
        ' anything was written.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Copies every control value into a template. Without an argument it writes the list's own
    ''' template. With one, it fills that throwaway template so an apply-all handler can read one
    ''' field from it. In both cases the list is made dirty and IsChanged becomes True.
    ''' </summary>
    Private Sub UpdateQuestionListTemplate(Optional ByVal fakeTemplate As TTQuestionListTemplate = Nothing)

        Dim template As TTQuestionListTemplate

        ' Update the common question properties (use values in template)
        If fakeTemplate Is Nothing Then
            template = _questionList.BaseSession.Template
        Else
            template = fakeTemplate
        End If

        ' If nothing is selected (index -1), no case matches and the template keeps its previous
        ' question type.
        Select Case Me.cboQuestionType.SelectedIndex
            Case 0 : template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
            Case 1 : template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.TrueFalse
            Case 2 : template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.NumericResponse
            Case 3 : template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.PriorityRanking
            Case 4 : template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.Essay
            Case 5 : template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.Matching
            Case 6 : template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
            Case 7 : template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.ShortAnswer
        End Select

        ' The selected item is text, converted to the property's type on assignment.
        template.NumberOfChoices = Me.cboAnswers.SelectedItem

        Select Case Me.cboBulletFormat.SelectedIndex
            Case 0 : template.BulletStyle = TTBulletStyle.ALPHA_UPPER
            Case 1 : template.BulletStyle = TTBulletStyle.ALPHA_LOWER
            Case 2 : template.BulletStyle = TTBulletStyle.NUMERIC
            Case 3 : template.BulletStyle = TTBulletStyle.NUMERIC_ZERO
        End Select

        template.CorrectValue = Me.txtCorrectPointVal.Value
        template.IncorrectValue = Me.txtIncorrectPointVal.Value
        template.QuestionFont = CType(Me.cboQuestionFont.SelectedItem, String)
        template.QuestionFontSize = CType(Me.cboQuestionFontSize.SelectedItem, Integer)
        template.AnswerFont = CType(Me.cboAnswerFont.SelectedItem, String)
        template.AnswerFontSize = CType(Me.cboAnswerFontSize.SelectedItem, Integer)
        template.ShowResults = Me.chkShowResults.Checked
        template.CountdownTimer = Me.chkUseCountdownTimers.Checked
        ' CInt rounds half to even, for example 2.5 becomes 2 and 3.5 becomes 4. The box limits
        ' input to 1 to 999.
        template.CountdownTime = CInt(Me.txtCountdownSeconds.Value)
        template.CorrectAnswerIndicator = Me.chkUseCorrectAnswerIndicators.Checked

        If Not Me.chkShowResponseGrid.Checked Then
            template.ResponseGrid = TTQuestion.TTResponseGrid.NONE
        Else
            ' Indexes 0 to 2 follow the cboResponseGrid resource order. An unselected combo leaves
            ' ResponseGrid unchanged.
            Select Case Me.cboResponseGrid.SelectedIndex
                Case 0 : template.ResponseGrid = TTQuestion.TTResponseGrid.TABLE
                Case 1 : template.ResponseGrid = TTQuestion.TTResponseGrid.RESPONSE
                Case 2 : template.ResponseGrid = TTQuestion.TTResponseGrid.NONRESPONSE
            End Select
        End If

        ' The base session has to be 'dirtied' for changes to take effect
        _questionList.MakeDirty()
        _isChanged = True
    End Sub

    Private Sub btnApplyAllBulletFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAllBulletFormat.Click
        If IsNothing(_questionList) Then Exit Sub
        ' Create a temporary question list template with the special case 
        ' settings to apply to all questions
        Dim template As New TTQuestionListTemplate
        ' This call also marks the list dirty and sets _isChanged, so IsChanged reports True even
        ' if the dialog is later cancelled.
        Call Me.UpdateQuestionListTemplate(template)

        ' Set the bullet style for all multiple choice questions
        For Each question As TTQuestion In _questionList.BaseSession.Questions
            With question
                ' Only multiple choice questions carry a bullet style. The cast below relies on
                ' this type check: a question of that type must be a MultiChoiceQuestion.
                If .BaseQuestionType = TTQuestionType.SingleResponse Then
                    Dim multiChoice As MultiChoiceQuestion = question
                    multiChoice.BulletStyle = template.BulletStyle
                End If
            End With
        Next
    End Sub


    Private Sub btnApplyAllCorrectPointVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAllCorrectPointVal.Click
        If IsNothing(_questionList) Then Exit Sub
        ' Create a temporary question list template with the special case 
        ' settings to apply to all questions
        Dim template As New TTQuestionListTemplate
        Call Me.UpdateQuestionListTemplate(template)

        ' Set the Correct value in Scoring properties for 
        ' all questions
        For Each question As TTQuestion In _questionList.BaseSession.Questions
            ' Point values are set on every question regardless of type.
            question.ScoringInfo.Correct = template.CorrectValue
        Next
    End Sub

    Private Sub btnApplyAllIncorrectPointVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAllIncorrectPointVal.Click
        If IsNothing(_questionList) Then Exit Sub
        ' Create a temporary question list template with the special case 
        ' settings to apply to all questions
        Dim template As New TTQuestionListTemplate
        Call Me.UpdateQuestionListTemplate(template)

        ' Set the Incorrect Value in scoring properties for 
        ' all questions
        For Each question As TTQuestion In _questionList.BaseSession.Questions
            question.ScoringInfo.Incorrect = template.IncorrectValue
        Next
    End Sub

    Private Sub btnApplyAllShowResults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAllShowResults.Click
        If IsNothing(_questionList) Then Exit Sub
        ' Create a temporary question list template with the special case 
        ' settings to apply to all questions
        Dim template As New TTQuestionListTemplate
        Call Me.UpdateQuestionListTemplate(template)

        ' Set the show results setting for all questions
        For Each question As TTQuestion In _questionList.BaseSession.Questions
            ' Applies to every question, not only multiple choice.
            question.ShowResults = template.ShowResults
        Next
    End Sub

    Private Sub btnApplyAllCountdownTimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAllCountdownTimer.Click
        If IsNothing(_questionList) Then Exit Sub
        ' Create a temporary question list template with the special case 
        ' settings to apply to all questions
        Dim template As New TTQuestionListTemplate
        Call Me.UpdateQuestionListTemplate(template)

        ' Set the countdown timer setting for all questions
        For Each question As TTQuestion In _questionList.BaseSession.Questions
            question.CountdownTimer = template.CountdownTimer
        Next
    End Sub

    Private Sub btnApplyAllCountdownSeconds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAllCountdownSeconds.Click
        If IsNothing(_questionList) Then Exit Sub
        ' Create a temporary question list template with the special case 
        ' settings to apply to all questions
        Dim template As New TTQuestionListTemplate
        Call Me.UpdateQuestionListTemplate(template)

        ' Set the countdown time for all questions
        For Each question As TTQuestion In _questionList.BaseSession.Questions
            question.CountdownTime = template.CountdownTime
        Next
    End Sub

    Private Sub btnApplyAllCorrectAnswerIndicator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAllCorrectAnswerIndicator.Click
        If IsNothing(_questionList) Then Exit Sub

        ' Create a temporary question list template with the special case 
        ' settings to apply to all questions
        Dim template As New TTQuestionListTemplate
        Call Me.UpdateQuestionListTemplate(template)

        ' Set the correct answer indicator for all multiple choice questions
        For Each question As TTQuestion In _questionList.BaseSession.Questions
            With question
                ' Same rule as for bullets: only multiple choice questions get the indicator, and
                ' the cast depends on the type check.
                If .BaseQuestionType = TTQuestionType.SingleResponse Then
                    Dim multiChoice As MultiChoiceQuestion = question
                    multiChoice.UseCorrectAnswerIndicator = template.CorrectAnswerIndicator
                End If
            End With
        Next
    End Sub

    Private Sub btnApplyAllResponseGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAllResponseGrid.Click
        If IsNothing(_questionList) Then Exit Sub

        ' Create a temporary question list template with the special case 
        ' settings to apply to all questions
        Dim template As New TTQuestionListTemplate
        Call Me.UpdateQuestionListTemplate(template)

        ' Set the response grid for all questions
        For Each question As TTQuestion In _questionList.BaseSession.Questions
            question.ResponseGrid = template.ResponseGrid
        Next
    End Sub

#End Region

End Class
