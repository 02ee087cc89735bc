' Shows a modal dialog that adds a version to a TTSession, built either from checked existing
' questions or from a count of new questions of one chosen type. A single shared form is reused by
' Display and released by CloseForm. Display refills the question list, restores earlier check
' marks and shows the dialog. The OK handler checks the numeric code, warns once about versioning,
' then creates and fills the version. Checked question keys are saved on closing, so reopening for
' the same session restores them.
Imports Lorvonia.TTSessionLibrary
Public Class frmVersionAdd
    ''' <summary>
    ''' The session currently shown; Display compares it by reference to decide whether the saved
    ''' keys still apply.
    ''' </summary>
    Private _questionList As TTSession
    ''' <summary>
    ''' True while the code box holds non-blank text; CheckAddStatus enables OK only when this is
    ''' true and one of the two options is checked.
    ''' </summary>
    Private _validVersion As Boolean = False
    ''' <summary>
    ''' Kept between Display calls until disposed or cleared by CloseForm.
    ''' </summary>
    Private Shared _form As frmVersionAdd

    ''' <summary>
    ''' Keys of the questions checked when the form last closed; Nothing means every item starts
    ''' checked.
    ''' </summary>
    Private selected As List(Of Integer) = Nothing

    ''' <summary>
    ''' The form is created only when none exists or it was disposed, so the question count and
    ''' default type are seeded once, and later calls keep what the user last entered there.
    ''' </summary>
    Public Shared Function Display(ByVal questionList As TTSession) As DialogResult
        If _form Is Nothing OrElse _form.IsDisposed Then
            _form = New frmVersionAdd
            _form.txtNumber.Text = questionList.QuestionCount
            _form.cboDefaultType.SelectedItem = TTQuestionListTemplate.GetDisplayName(questionList.Template.QuestionType)
        End If

        ' A different session object makes the saved keys meaningless, so all of its questions
        ' start checked.
        If Not (questionList Is _form._questionList) Then
            _form.selected = Nothing
        End If

        _form.lstvQuestions.Items.Clear()

        'Update the questions list
        _form.lstvQuestions.Columns.Clear()
        _form.lstvQuestions.Columns.Add(My.Resources.Localization.Text)
        With _form.lstvQuestions.Columns.Item(0)
            .Width = _form.lstvQuestions.ClientSize.Width
        End With

        Dim questionNumber As Integer = 1
        Dim listItem As ListViewItem
        Dim questionText As String

        ' Items follow session order, so a list index equals the index later passed to
        ' _questionList.Question; for example, the third question shows as "3. " followed by its
        ' text.
        For Each qN As TTQuestion In questionList.Questions
            questionText = ReplaceSpecialChars(qN.Text)
            ' Text that is blank after special characters are replaced falls back to
            ' EmptyQuestionText, while the tooltip keeps the raw text.
            If (questionText = "") Then
                questionText = qN.EmptyQuestionText
            End If
            listItem = _form.lstvQuestions.Items.Add(questionNumber & ". " & questionText)
            listItem.ToolTipText = qN.Text
            If (_form.selected Is Nothing) Then
                listItem.Checked = True
            Else
                listItem.Checked = _form.selected.Contains(qN.Key)
            End If
            questionNumber += 1
        Next

        'Clear the Version field
        _form.txtCode.Text = ""

        _form._questionList = questionList

        _form.CheckAddStatus()

        Return _form.ShowDialog()
    End Function

    ''' <summary>
    ''' After disposal the next Display builds a fresh form, which resets the seeded fields and
    ''' forgets the saved selection.
    ''' </summary>
    Public Shared Sub CloseForm()
        If Not _form Is Nothing Then
            _form.Dispose()
            _form = Nothing
        End If
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim i As Integer

        For i = 0 To lstvQuestions.Items.Count - 1
            lstvQuestions.Items(i).Checked = True
        Next

    End Sub

    Private Sub btnDeselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeselectAll.Click
        Dim i As Integer

        For i = 0 To lstvQuestions.Items.Count - 1
            lstvQuestions.Items(i).Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Selecting an option checks it and clears the other, so both handlers run. Only the one that
    ''' becomes visible resizes the form, to 60 pixels below its panel.
    ''' </summary>
    Private Sub optExistingQuestions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optExistingQuestions.CheckedChanged

        pnlExisting.Visible = optExistingQuestions.Checked
        If (pnlExisting.Visible) Then
            Me.Height = pnlExisting.Bottom + 60
        End If

        CheckAddStatus()
    End Sub

    Private Sub optNewQuestions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNewQuestions.CheckedChanged

        pnlNewQuestions.Visible = optNewQuestions.Checked
        If (pnlNewQuestions.Visible) Then
            ' The new-questions panel is moved onto the existing panel's position so both options
            ' use the same area.
            pnlNewQuestions.Location = pnlExisting.Location
            Me.Height = pnlNewQuestions.Bottom + 60
        End If

        CheckAddStatus()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        pnlNewQuestions.Visible = False
        pnlExisting.Visible = False

        ' Neither panel shows at first, so the form is cut off just above them and OK stays
        ' disabled.
        Me.Height = pnlExisting.Top + 60

        ' Fills the type box with the display names of blade type values 0 through 7.
        For i As Integer = 0 To 7
            cboDefaultType.Items.Add(QuestionBladeTypeConverter.GetDisplayName(i))
        Next

        cboDefaultType.SelectedItem = QuestionBladeTypeConverter.GetDisplayName(QuestionBladeType.MULTIPLE_CHOICE)

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' A linear scan that converts each version's code with CInt and compares it numerically, so
    ''' the codes "007" and "7" match.
    ''' </summary>
    Private Function VersionExists(ByVal versionCode As Integer) As TTVersion

        For Each version As TTVersion In _questionList.Versions
            If (CInt(version.Code) = versionCode) Then
                Return version
            End If
        Next

        Return Nothing

    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim dialogBoxCanceled As Boolean
        Dim versionCode As Integer
        Dim version As TTVersion
        Dim counter As Integer
        ' Text that is not a whole number in range is taken as 0. "000" also becomes 0, and both
        ' are rejected below.
        If Not Integer.TryParse(Trim(txtCode.Text), versionCode) Then
            versionCode = 0
        End If
        'check for invalid version codes
        If versionCode = 0 Then
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.Version_OnlyZerosWarning, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Exit Sub
        End If

        'check for duplicates
        If VersionExists(versionCode.ToString) IsNot Nothing Then
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.VersionExistsWarning & VersionExists(CInt(Trim(txtCode.Text))).Code, MsgBoxStyle.OkOnly, My.Resources.Localization.VersionExists, Nothing, "OK")
            Exit Sub
        End If

        'if it's the first version added. alert user on implications. 
        dialogBoxCanceled = False
        ' The warning appears only before the first version is added and only if it hasn't been
        ' suppressed. The suppression choice is stored whether the user confirms or cancels.
        If _questionList.VersionCount = 0 AndAlso g_oSettings.HideVersionWarningMessage = False Then
            Dim result As DialogResult = CYVIRO.TTMsgBox.ShowFormWithSuppression(dialogBoxCanceled, My.Resources.Localization.VersioningWarningMessage, MsgBoxStyle.OkCancel, My.Resources.Localization.VersionWarning, Nothing, My.Resources.Localization.AddVersion)

            If (result = DialogResult.Cancel) Then
                g_oSettings.HideVersionWarningMessage = dialogBoxCanceled

                Exit Sub
            Else
                g_oSettings.HideVersionWarningMessage = dialogBoxCanceled
            End If
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK

        ' The code is stored as the parsed number's text, so "0012" becomes "12".
        version = _questionList.AddVersion(versionCode.ToString)

        If optExistingQuestions.Checked Then
            selected = New List(Of Integer)

            ' Add the existing question to the specific version
            For counter = 0 To lstvQuestions.CheckedIndices.Count - 1
                version.AddQuestion(_questionList.Question(lstvQuestions.CheckedIndices(counter)))
                selected.Add(_questionList.Question(lstvQuestions.CheckedIndices(counter)).Key)
            Next
        Else
            ' Add the new question to the specific version if we use new questions 
            For counter = 0 To txtNumber.Value - 1 Step 1
                Dim question As TTQuestion = QuestionBlade.AddQuestionBasedonBladeType(_questionList, QuestionBladeTypeConverter.GetEnum(CType(cboDefaultType.SelectedItem, String)), Nothing)
                version.AddQuestion(question)
            Next
        End If

        If optExistingQuestions.Checked Then
            version.Randomize(chkRandomizeQuestions.Checked, chkRandomizeAnswers.Checked)
        End If

        _questionList.MakeDirty()

        ' The version is kept either way; this only warns when it has more than 250 questions or
        ' more than 50 true/false questions.
        If (version.QuestionCount > 250 OrElse Common.TrueFalseCount(version) > 50) Then
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.QuestionListSizeMessage, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Recomputes OK's enabled state; it runs after every option or code change.
    ''' </summary>
    Private Sub CheckAddStatus()
        If _validVersion Then
            If optExistingQuestions.Checked OrElse optNewQuestions.Checked Then
                btnOK.Enabled = True
                Return
            End If
        End If

        btnOK.Enabled = False
    End Sub

    Private Sub txtCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCode.TextChanged

        If Trim(txtCode.Text) = "" Then
            _validVersion = False
        Else
            _validVersion = True
        End If
        CheckAddStatus()

    End Sub

    ''' <summary>
    ''' This also runs on Cancel, so the check marks are saved even when no version is added.
    ''' </summary>
    Private Sub frmVersionAdd_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save checked index 
        selected = New List(Of Integer)
        For i As Integer = 0 To lstvQuestions.CheckedIndices.Count - 1
            selected.Add(_questionList.Question(lstvQuestions.CheckedIndices(i)).Key)
        Next
    End Sub
End Class
