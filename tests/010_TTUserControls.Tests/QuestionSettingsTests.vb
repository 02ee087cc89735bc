' The question-properties pane: shows a question and writes each change back to it.
Imports Lorvonia.TTSessionLibrary
Imports TTUserControls

''' <summary>
''' xunit makes a new instance for each test, so every test gets a fresh form, pane and session.
''' Dispose disposes the form, and the pane goes with it.
''' </summary>
Public Class QuestionSettingsTests
    Implements IDisposable

    ''' <summary>
    ''' The tall host leaves room for the docked pane. It is shown in the constructor so the pane's
    ''' controls are created before any test sets values on them.
    ''' </summary>
    Private ReadOnly _host As New Form With {.Width = 300, .Height = 700}
    Private ReadOnly _pane As New TTQuestionSettings With {.Dock = DockStyle.Fill}
    Private ReadOnly _session As New TTSession(TTSessionType.DraleZa)

    Public Sub New()
        _host.Controls.Add(_pane)
        _host.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _host.Dispose()
    End Sub

    <Fact>
    Public Sub MultipleChoice_ShowsTheAnswersAndWritesCorrectAnswerAndResponseLimitBack()
        Dim q = DirectCast(_session.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.BulletStyle = TTBulletStyle.ALPHA_UPPER
        For Each a In {"Red", "Blue", "Green"}
            q.AddAnswer(a)
        Next
        Dim correctText As String = Nothing
        AddHandler _pane.QuestionCorrectText, Sub(text) correctText = text
        _pane.SetQuestion(q, Nothing)

        ' The rows are sorted by Top, so index 0 is the first answer on screen whatever the order
        ' of the Controls collection.
        Dim rows = _pane.avAnswers.Controls.OfType(Of AnswerViewItem)().OrderBy(Function(r) r.Top).ToList()
        Assert.Equal({"Red", "Blue", "Green"}, rows.Select(Function(r) r.txtAnswer.Text))
        ' ALPHA_UPPER appears in the combo box as "A, B, C, D".
        Assert.Equal("A, B, C, D", _pane.cboBulletStyle.SelectedItem)
        Assert.False(_pane.chkMultipleResponse.Checked)

        ' Marking Blue correct raises AnswersChanged; the pane reports the new correct bullet.
        rows(1).cboAnsValue.SelectedIndex = 0
        Assert.True(q.Answers(1).IsCorrect)
        ' Blue is the second answer, so with upper-case letters the reported correct bullet is
        ' "B".
        Assert.Equal("B", correctText)

        _pane.chkMultipleResponse.Checked = True
        ' The limit is set after Multiple Response is checked, and "3" is stored as ResponseLimit
        ' 3.
        _pane.cboResponses.SelectedItem = "3"
        Assert.Equal(3, q.ResponseLimit)
        _pane.cboBulletStyle.SelectedItem = "0, 1, 2, 3"
        Assert.Equal(TTBulletStyle.NUMERIC_ZERO, q.BulletStyle)
    End Sub

    <Fact>
    Public Sub ResponseGrid_ChoiceIsStoredAsTheGridType()
        Dim q = DirectCast(_session.AddQuestion(TTQuestionType.SingleResponse), MultiChoiceQuestion)
        q.AddAnswer("Yes")
        _pane.SetQuestion(q, Nothing)
        ' Checking the box alone stores TABLE. Choosing "Non-Response" stores NONRESPONSE, and
        ' unchecking stores NONE.
        _pane.chkResponseGrid.Checked = True
        Assert.Equal(TTQuestion.TTResponseGrid.TABLE, q.ResponseGrid)
        _pane.cboResponseGrid.SelectedItem = "Non-Response"
        Assert.Equal(TTQuestion.TTResponseGrid.NONRESPONSE, q.ResponseGrid)
        _pane.chkResponseGrid.Checked = False
        Assert.Equal(TTQuestion.TTResponseGrid.NONE, q.ResponseGrid)
    End Sub

    <Fact>
    Public Sub Numeric_ValueAndRangeAreStoredWhenTheBoxLosesFocus()
        Dim q = DirectCast(_session.AddQuestion(TTQuestionType.Numeric), NumericResponseQuestion)
        _pane.SetQuestion(q, Nothing)
        _pane.tbMinimum.Text = "1"
        _pane.tbMaximum.Text = "10"
        ' 12 lies outside the range 1 to 10. Focus is placed on that box before LoseFocus so its
        ' text is the one written back.
        _pane.tbAcceptableValue.Text = "12"
        _pane.ActiveControl = _pane.tbAcceptableValue
        _pane.LoseFocus()
        ' The range widens to take the acceptable value in.
        Assert.Equal(NumericResponseValueType.CorrectAndRange, q.NumericValueType)
        ' After widening, the minimum stays 1 and the maximum becomes 12, giving {12, 1, 12}.
        Assert.Equal({12.0, 1.0, 12.0}, {q.AcceptableValue, q.MinimumValue, q.MaximumValue})
    End Sub
End Class
