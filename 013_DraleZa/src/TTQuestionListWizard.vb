' Lets the user name and describe a new question list, pick its settings directly or from a saved
' favorite template, and then builds, saves and opens that list. On load, templates come from the
' repository, and each settings menu is filled before the favorites menu makes its first
' selection. CreateTemplateFromForm and ApplyTemplateToForm translate between the controls and a
' TTQuestionListTemplate in opposite directions, using the same index mappings. Creating a list
' validates the name, builds a TTSession in the shared _questionList field, saves it under
' QuestionListDirectory and hands it to the main form's editor.
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository

Imports CYVIRO

Friend Class TTQuestionListWizard

    ''' <summary>
    ''' Built by CreateQuestionList and read back right after by the create button handler, which
    ''' saves it and passes it to the editor.
    ''' </summary>
    Private _questionList As TTSession = Nothing
    ''' <summary>
    ''' Always ends with a backslash once set through the property, so a name and the extension can
    ''' be concatenated directly into a path.
    ''' </summary>
    Private _questionListDirectory As String = Nothing
    ''' <summary>
    ''' Appended to the trimmed name both when checking for an existing file and when naming the new
    ''' session, so the two checks agree.
    ''' </summary>
    Private Const QUESTION_LIST_EXTENSION As String = ".tpqx"

    Public Property QuestionListDirectory() As String
        Get
            Return _questionListDirectory
        End Get
        Set(ByVal value As String)
            ' Nothing or an empty string falls back to the repository's question list directory,
            ' so the value is not empty when the next line checks its ending.
            If IsNothing(value) OrElse value = "" Then value = Repository.QuestionListDirectory
            ' E.g. "C:\Lists" becomes "C:\Lists\", while "C:\Lists\" stays unchanged.
            If Not value.EndsWith("\") Then value += "\"
            _questionListDirectory = value
        End Set
    End Property

    Private Sub TTQuestionListWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'get the question list template from the repository, populate combo box with them
        Repository.LoadQuestionListTemplates()

        'load the data related items (date)
        lblDateField.Text = Today.ToShortDateString()

        'Initialize the controls on the "Settings" pane
        InitializeDefaultQuestionTypeMenu()
        InitializeNumAnswersMenu()
        InitializeBulletFormatMenu()
        InitializeFontMenus()
        InitializeResponseGridMenu()
        ' Runs last: PopulateFavoritesMenu clears the combo box, and setting index 0 then raises
        ' SelectedIndexChanged, which applies a default template to the controls and so relies on
        ' the other menus already holding their items.
        IntializeFavoritesMenu()
    End Sub
#Region "Event Handlers"
    Private Sub cboFavorites_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFavorites.SelectedIndexChanged
        Dim template As TTQuestionListTemplate = Nothing

        ' Index 0 is the "None" entry that PopulateFavoritesMenu puts first, so only higher
        ' indexes hold saved templates; "None" resets the controls from a freshly constructed
        ' template.
        If cboFavorites.SelectedIndex > 0 Then
            template = CType(cboFavorites.SelectedItem, TTQuestionListTemplate)
        Else
            template = New TTQuestionListTemplate
        End If

        ApplyTemplateToForm(template)
    End Sub
    ''' <summary>
    ''' Also fires when ApplyTemplateToForm changes the check box, keeping the dropdown's enabled
    ''' state in step with a loaded template.
    ''' </summary>
    Private Sub chkShowResponseGrid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowResponseGrid.CheckedChanged
        'Enable and disable the choose response grids dropdown based on the checkbox
        If chkShowResponseGrid.Checked Then
            cboResponseGrid.Enabled = True
        Else
            cboResponseGrid.Enabled = False
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The wizard sits inside a parent form, so cancelling closes that whole form.
        Me.ParentForm.Close()
    End Sub
    Private Sub btnSaveAsFavorite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveAsFavorite.Click
        Dim favoritesDialog As New frmQuestionListFavorites
        ' The dialog receives the current control settings as a new template, plus the selected
        ' favorite when one other than "None" is chosen.
        favoritesDialog.QuestionListTemplate = CreateTemplateFromForm()

        If cboFavorites.SelectedIndex > 0 Then
            favoritesDialog.SelectedTemplate = cboFavorites.SelectedItem
        End If

        Dim favoritesResult As DialogResult = favoritesDialog.ShowDialog()

        ' Cancel leaves the favorites list and controls untouched; any other result rebuilds the
        ' list from Repository.QuestionListTemplates and reselects the dialog's chosen template.
        If favoritesResult = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        Else
            'we need to update the favorites pane
            PopulateFavoritesMenu()

            'Ensure that the correct item is selected
            If IsNothing(favoritesDialog.SelectedTemplate) Then
                ' With no chosen template the combo falls back to "None"; changing the index here
                ' can raise SelectedIndexChanged, but the controls are set from the dialog's
                ' template a few lines later.
                cboFavorites.SelectedIndex = 0
            ElseIf cboFavorites.Items.Contains(favoritesDialog.SelectedTemplate) Then
                cboFavorites.SelectedItem = favoritesDialog.SelectedTemplate
            Else ' If we can't pinpoint the template for some reason, don't select one
                cboFavorites.SelectedIndex = 0
            End If

            ' Applied last so the controls show the dialog's template even after a selection
            ' change above applied a different one.
            ApplyTemplateToForm(favoritesDialog.QuestionListTemplate)
        End If
    End Sub
#End Region
#Region "Menu Initialization"
    'Favorites
    Private Sub IntializeFavoritesMenu()
        PopulateFavoritesMenu()
        cboFavorites.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' The arrow image is always updated; the Visible checks stop the height from growing or
    ''' shrinking twice when the panel is already in the requested state.
    ''' </summary>
    Public Sub ToggleTemplateSettings(ByVal show As Boolean)
        If show Then
            pbToggleSettings.Image = My.Resources.ExpandedArrow
            If pnlTemplateSettings.Visible Then Exit Sub
            Me.Height += pnlTemplateSettings.Height
            pnlTemplateSettings.Visible = True
            btnSaveAsFavorite.Visible = True
        Else
            pbToggleSettings.Image = My.Resources.CollapsedArrow
            If Not pnlTemplateSettings.Visible Then Exit Sub
            Me.Height -= pnlTemplateSettings.Height
            pnlTemplateSettings.Visible = False
            btnSaveAsFavorite.Visible = False
        End If
    End Sub
    Private Sub PopulateFavoritesMenu()
        'always add in "None" so uses can revert to the default template
        cboFavorites.Items.Clear()
        cboFavorites.Items.Add(My.Resources.Localization.None)
        ' Templates follow "None", so a template's combo index is its list position plus one.
        cboFavorites.Items.AddRange(Repository.QuestionListTemplates.ToArray())
    End Sub
    'Question list settings
    Private Sub InitializeDefaultQuestionTypeMenu()
        cboQuestionType.SelectedIndex = 0
    End Sub
    Private Sub InitializeNumAnswersMenu()
        cboNumAnswers.Items.Clear()
        ' Items are boxed Integers, so CreateTemplateFromForm reads them with CInt and
        ' ApplyTemplateToForm selects by an equal value.
        cboNumAnswers.Items.AddRange(New Object() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10})
        ' E.g. index 3 holds the Integer 4, giving four choices per question by default.
        cboNumAnswers.SelectedIndex = 3 ' set it to index 3 which corresponds to 4 answers per question
    End Sub
    Private Sub InitializeBulletFormatMenu()
        cboBulletFormat.Items.Clear()
        cboBulletFormat.Items.Add("A, B, C, D")
        cboBulletFormat.Items.Add("a, b, c, d")
        cboBulletFormat.Items.Add("1, 2, 3, 4")
        cboBulletFormat.Items.Add("0, 1, 2, 3")
        cboBulletFormat.SelectedIndex = 0
    End Sub
    Private Sub InitializeFontMenus()
        cboQuestionFont.Items.Clear()
        cboQuestionFontSize.Items.Clear()
        cboAnswerFont.Items.Clear()
        cboAnswerFontSize.Items.Clear()

        ' Font sizes are selected as strings ("12" here, and via ToString in ApplyTemplateToForm)
        ' and read back with CInt in CreateTemplateFromForm.
        cboQuestionFont.Items.AddRange(TCSettings.GetFontFamilies())
        cboQuestionFontSize.Items.AddRange(TCSettings.GetFontSizes())
        cboAnswerFont.Items.AddRange(TCSettings.GetFontFamilies())
        cboAnswerFontSize.Items.AddRange(TCSettings.GetFontSizes())

        cboQuestionFont.SelectedItem = "Verdana"
        cboQuestionFontSize.SelectedItem = "12"
        cboAnswerFont.SelectedItem = "Verdana"
        cboAnswerFontSize.SelectedItem = "12"
    End Sub
    Private Sub InitializeResponseGridMenu()
        cboResponseGrid.Items.Clear()
        ' Item order fixes the index mapping used in both template methods: 0 table, 1 responded,
        ' 2 non-responded.
        cboResponseGrid.Items.Add(My.Resources.Localization.Grid_Table)
        cboResponseGrid.Items.Add(My.Resources.Localization.Grid_Response)
        cboResponseGrid.Items.Add(My.Resources.Localization.Grid_NonResponse)
        cboResponseGrid.SelectedIndex = 0
    End Sub
#End Region
#Region "Question List Creation"

    ''' <summary>
    ''' Steps run in order: clean the description, reject an empty, badly named or existing name
    ''' with a message and no list created, then create, save, warn on size and open the editor.
    ''' </summary>
    Private Sub btnCreateList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateList.Click
        'make sure the question list has a name
        Dim questionListName As String = ""

        ' Carriage returns, line feeds and vertical tabs are stripped so the saved description is
        ' a single line; the text box itself is rewritten too.
        tbDescription.Text = Replace(tbDescription.Text, Chr(13), "")
        tbDescription.Text = Replace(tbDescription.Text, Chr(10), "")
        tbDescription.Text = Replace(tbDescription.Text, vbCrLf, "")
        tbDescription.Text = Replace(tbDescription.Text, vbVerticalTab, "")

        ' Trimmed here for validation; IsQuestionListNameUnique and CreateQuestionList trim
        ' tbName.Text again themselves, so all three use the same name.
        questionListName = Trim(tbName.Text)

        If String.IsNullOrEmpty(questionListName) Then
            TTMsgBox.ShowForm(My.Resources.Localization.QuestionList_NameRequired, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return
        End If

        'make sure it doesn't contain bad filesystem characters
        If Repository.FilenameHasInvalidChars(questionListName) Then
            ' The message lists the offending characters found by comparing the name with the
            ' platform's invalid file name characters.
            TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.QuestionListName_CharactersNotPermitted, GetInvalidCharacters(questionListName, IO.Path.GetInvalidFileNameChars())), MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return
        End If

        'check if it's a repeat
        If Not IsQuestionListNameUnique() Then
            TTMsgBox.ShowForm(My.Resources.Localization.QuestionList_NameExists, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return
        Else 'we can create and save a question list
            'create the question list!!!!
            CreateQuestionList()

            'clean up the working directory for this question list
            If IO.Directory.Exists(_questionList.WorkingDirectory) Then
                IO.Directory.Delete(_questionList.WorkingDirectory, True)
            End If

            ' save the questionList file
            Repository.SaveQuestionListFile(_questionList, _questionList.FileName)

            'check if they created a large list, if so, display a warning message 
            'TP regions has set question threshold to 50 for False/True
            'if the list has more than 50 true false questions show the threshold message
            If _questionList.QuestionCount > 250 OrElse Common.TrueFalseCount(_questionList) > 50 Then
                TTMsgBox.ShowForm(My.Resources.Localization.QuestionListSizeMessage, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            End If

            ' The reference is kept before the parent form closes and is stored in
            ' g_NewQuestionList after the editor is shown.
            Dim newList As TTSession = _questionList

            'get rid of this dialog and open up the editor for this list
            Me.ParentForm.Close()
            g_frmMainNew.ShowQuestionListEditor(_questionList)
            g_NewQuestionList = newList
        End If
    End Sub

    ''' <summary>
    ''' A file at directory plus trimmed name plus extension means the name is taken; e.g.
    ''' "C:\Lists\" and " Quiz " check "C:\Lists\Quiz.tpqx". Any exception from the check also
    ''' counts as taken, which blocks creation.
    ''' </summary>
    Private Function IsQuestionListNameUnique() As Boolean
        Try
            Return Not IO.File.Exists(_questionListDirectory & Trim(tbName.Text) & QUESTION_LIST_EXTENSION)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function HandleDuplicateNames(ByVal name As String, ByVal directory As String, ByVal extension As String) As String
        Dim candidateName As String = name
        Dim count As Integer = 2

        While (IO.File.Exists(directory & candidateName & extension))
            candidateName = name & " (" & CStr(count) & ")"
            count = count + 1
        End While

        Return candidateName
    End Function

    ''' <summary>
    ''' Order matters: FileName is set before FreeFileName is applied to it, and Name is taken from
    ''' PlainFileName only after that, so the session's name follows the final file name.
    ''' </summary>
    Private Sub CreateQuestionList()
        'Create a new session of the proper type
        _questionList = New TTSession(TTSessionType.QuestionList)
        _questionList.WorkingDirectory = Repository.WorkingQuestionListPath
        _questionList.FileName = Trim(tbName.Text) & QUESTION_LIST_EXTENSION
        _questionList.Path = _questionListDirectory
        _questionList.FileName = FileIO.FreeFileName(_questionList.FileName)
        _questionList.Name = _questionList.PlainFileName
        _questionList.Description = tbDescription.Text
        _questionList.Template = CreateTemplateFromForm()
        ' Questions are added last, after Template has been set on the session.
        AddQuestions()
    End Sub
#End Region
#Region "Helper Methods"
    ''' <summary>
    ''' Reads every settings control into a new template; the combo indexes here must match the item
    ''' order added in the Initialize methods.
    ''' </summary>
    Private Function CreateTemplateFromForm()
        Dim template As New TTQuestionListTemplate

        template.CorrectValue = tbCorrectPtVal.Value
        template.IncorrectValue = tbIncorrectPtVal.Value
        template.NumberOfQuestions = CInt(tbNumQuestions.Value)

        ' Agree/disagree, yes/no, likert and custom likert (indexes 2 to 5) all become
        ' MultipleChoice, so the template does not record which of these was chosen.
        Select Case cboQuestionType.SelectedIndex
            Case 0 'multiple choice
                template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
            Case 1 'true/false
                template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.TrueFalse
            Case 2 'agree/disagree
                template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
            Case 3 'yes/no
                template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
            Case 4 'likert
                template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
            Case 5 'custom likert
                template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
            Case 6 'Numeric question
                template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.NumericResponse
            Case 7 'AlphaNumeric question
                template.QuestionType = TTQuestionListTemplate.TTExternalQuestionType.ShortAnswer
        End Select
        template.NumberOfChoices = CInt(cboNumAnswers.SelectedItem)

        Select Case cboBulletFormat.SelectedIndex
            Case 0 'A,B,C
                template.BulletStyle = TTBulletStyle.ALPHA_UPPER
            Case 1 'a,b,c
                template.BulletStyle = TTBulletStyle.ALPHA_LOWER
            Case 2 '1,2,3
                template.BulletStyle = TTBulletStyle.NUMERIC
            Case 3 '0,1,2
                template.BulletStyle = TTBulletStyle.NUMERIC_ZERO
        End Select

        template.QuestionFont = CStr(cboQuestionFont.SelectedItem)
        template.QuestionFontSize = CInt(cboQuestionFontSize.SelectedItem)
        template.AnswerFont = CStr(cboAnswerFont.SelectedItem)
        template.AnswerFontSize = CInt(cboAnswerFontSize.SelectedItem)
        template.ShowResults = chkShowResults.Checked
        template.CorrectAnswerIndicator = chkUseCorrectAnswerIndicators.Checked
        template.CountdownTimer = chkUseCountdownTimers.Checked
        template.CountdownTime = CInt(tbCountdownSeconds.Value)

        ' An unchecked box stores NONE whatever the dropdown shows.
        If Not chkShowResponseGrid.Checked Then
            template.ResponseGrid = TTQuestion.TTResponseGrid.NONE
        Else
            Select Case cboResponseGrid.SelectedIndex
                Case 0 'Only Grid
                    template.ResponseGrid = TTQuestion.TTResponseGrid.TABLE
                Case 1 'Only Responded Colors
                    template.ResponseGrid = TTQuestion.TTResponseGrid.RESPONSE
                Case 2 'Only Non-Responed Colors
                    template.ResponseGrid = TTQuestion.TTResponseGrid.NONRESPONSE
            End Select
        End If

        Return template
    End Function

    ''' <summary>
    ''' Does the reverse of CreateTemplateFromForm, writing a template's values back into the
    ''' controls; the numeric boxes are set through their Text.
    ''' </summary>
    Private Sub ApplyTemplateToForm(ByVal template As TTQuestionListTemplate)
        tbCorrectPtVal.Text = template.CorrectValue
        tbIncorrectPtVal.Text = template.IncorrectValue
        tbNumQuestions.Text = template.NumberOfQuestions

        ' Select Case runs only the first matching Case, so MultipleChoice selects index 0.
        Select Case template.QuestionType
            Case TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
                cboQuestionType.SelectedIndex = 0 'multiple choice
            Case TTQuestionListTemplate.TTExternalQuestionType.TrueFalse
                cboQuestionType.SelectedIndex = 1 'true/false
            Case TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
                cboQuestionType.SelectedIndex = 2 'agree/disagree
            Case TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
                cboQuestionType.SelectedIndex = 3 'yes/no
            Case TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
                cboQuestionType.SelectedIndex = 4 'likert
            Case TTQuestionListTemplate.TTExternalQuestionType.MultipleChoice
                cboQuestionType.SelectedIndex = 5 'likert custom index
            Case TTQuestionListTemplate.TTExternalQuestionType.NumericResponse
                cboQuestionType.SelectedIndex = 6 'numeric custom index
            Case TTQuestionListTemplate.TTExternalQuestionType.ShortAnswer
                cboQuestionType.SelectedIndex = 7 'alphanumeric custom index
        End Select

        cboNumAnswers.SelectedItem = template.NumberOfChoices

        Select Case template.BulletStyle
            Case TTBulletStyle.ALPHA_UPPER
                cboBulletFormat.SelectedIndex = 0 'A,B,C
            Case TTBulletStyle.ALPHA_LOWER
                cboBulletFormat.SelectedIndex = 1 'a,b,c
            Case TTBulletStyle.NUMERIC
                cboBulletFormat.SelectedIndex = 2 '1,2,3
            Case TTBulletStyle.NUMERIC_ZERO
                cboBulletFormat.SelectedIndex = 3 '0,1,2
        End Select

        cboQuestionFont.SelectedItem = template.QuestionFont
        cboQuestionFontSize.SelectedItem = template.QuestionFontSize.ToString
        cboAnswerFont.SelectedItem = template.AnswerFont
        cboAnswerFontSize.SelectedItem = template.AnswerFontSize.ToString
        chkShowResults.Checked = template.ShowResults
        chkUseCorrectAnswerIndicators.Checked = template.CorrectAnswerIndicator
        chkUseCountdownTimers.Checked = template.CountdownTimer
        tbCountdownSeconds.Text = template.CountdownTime

        ' NONE unchecks the box and resets the dropdown to its first item, so re-checking shows
        ' the table grid.
        If template.ResponseGrid = TTQuestion.TTResponseGrid.NONE Then
            chkShowResponseGrid.Checked = False
            cboResponseGrid.SelectedIndex = 0 ' default
        Else
            chkShowResponseGrid.Checked = True

            Select Case template.ResponseGrid
                Case TTQuestion.TTResponseGrid.TABLE
                    cboResponseGrid.SelectedIndex = 0 'default 
                Case TTQuestion.TTResponseGrid.RESPONSE
                    cboResponseGrid.SelectedIndex = 1
                Case TTQuestion.TTResponseGrid.NONRESPONSE
                    cboResponseGrid.SelectedIndex = 2
            End Select
        End If
    End Sub
#End Region
    Private Sub AddQuestions()
        ' Runs tbNumQuestions.Value times: e.g. 5 gives i = 0 to 4, five questions, while 0 gives
        ' 0 to -1 and adds none.
        For i As Integer = 0 To CInt(tbNumQuestions.Value - 1)
            TemplateModule.AddQuestion(_questionList)
        Next
    End Sub

    Private Sub lblTemplateSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbToggleSettings.Click, lblTemplateSettings.Click
        ' Both the arrow picture and the label flip the saved setting, so the panel's open state
        ' is kept in g_oSettings.
        g_oSettings.ShowQuestionListWizardSettings = Not g_oSettings.ShowQuestionListWizardSettings
        ToggleTemplateSettings(g_oSettings.ShowQuestionListWizardSettings)
    End Sub
End Class
