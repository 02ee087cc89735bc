' Wraps one session question as a bindable editor row: its text, type, answer counts, correct
' answers and numeric range are exposed as strings and integers that raise PropertyChanged. Each
' setter turns user input into edits on the question's Base object, marks the owning session dirty
' through Parent.MakeDirty, then raises notices for every property whose shown value may have
' moved. Shared state spans all instances: one expanded blade, one question width and one
' SelectedChanged event. A type change builds a replacement through AddQuestionBasedonBladeType,
' puts it in the old question's slot in the session and in each version, then removes the old
' question. Notices from the wrapped question are relayed under blade property names unless a bulk
' edit has set the ignore flag.
Imports Lorvonia.TTSessionLibrary
Imports System.ComponentModel
Imports DraleZa.My.Resources

Public Class QuestionBlade
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' WithEvents wires oQuestion_PropertyChanged to this field, so when ChangeQuestionType
    ''' reassigns it, VB unhooks the old question and hooks the new one without any extra code.
    ''' </summary>
    Private WithEvents _question As ITTQuestion
    Private _index As Integer = 0
    Private _selected As Boolean = False
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Shared, so every subscriber hears about every blade; Selected raises it only when a blade
    ''' becomes selected, never when one is deselected.
    ''' </summary>
    Public Shared Event SelectedChanged(ByVal blade As QuestionBlade)
    ''' <summary>
    ''' Set for the length of the AnswerCount setter so that PropertyChanged raised by the question
    ''' while answers are added or removed is dropped; the setter raises its own notices once the
    ''' loop is done.
    ''' </summary>
    Private _ignoreQuestionPropertyChange As Boolean = False

    Private _hasCorrectFocus As Boolean = False
    ''' <summary>
    ''' While True, an empty multiple-choice correct text is shown as empty rather than as the
    ''' placeholder. Flipping it raises CorrectText so the binding re-reads and swaps between the
    ''' two.
    ''' </summary>
    Friend Property HasCorrectFocus() As Boolean
        Get
            Return _hasCorrectFocus
        End Get
        Set(ByVal value As Boolean)
            If _hasCorrectFocus <> value Then
                _hasCorrectFocus = value
                NotifyPropertyChanged("CorrectText")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Shared across instances, so at most one blade is expanded at a time; the Expanded and
    ''' Selected setters keep this by collapsing the previous holder first.
    ''' </summary>
    Private Shared _expanded As QuestionBlade = Nothing
    ''' <summary>
    ''' Last multiple-choice correct text the getter built. SetMultiChoiceCorrectText reads it to
    ''' decide whether empty input should wipe the existing correct marks.
    ''' </summary>
    Private _currentCorrectText As String = ""
    ''' <summary>
    ''' Starts as Gray, matching the placeholder that CorrectText shows for a question with no
    ''' correct answer; only "Gray" and "Black" are ever stored.
    ''' </summary>
    Private _correctTextColor As String = "Gray"

    ''' <summary>
    ''' One width for all blades; SetQuestionWidth changes it for every instance but raises no
    ''' notice, so bound views pick it up only when they next read QuestionWidth.
    ''' </summary>
    Private Shared _questionWidth As Integer = 0

    Public ReadOnly Property QuestionWidth() As Integer
        Get
            Return _questionWidth
        End Get
    End Property

    Public Shared Sub SetQuestionWidth(ByVal iValue As Integer)
        _questionWidth = iValue
    End Sub

    Public ReadOnly Property IsVersion() As Boolean
        Get
            Return _question.IsVersion
        End Get
    End Property

    Public Shared ReadOnly Property ExpandedBlade() As QuestionBlade
        Get
            Return _expanded
        End Get
    End Property

    ''' <summary>
    ''' Separators for typed bullets in correct-text input, e.g. "A, C;D" splits into A, C and D.
    ''' </summary>
    Private Const DELIMITERS As String = " ,;"

    Public Property Keywords() As String
        Get
            ' Non-short-answer questions show an empty string and ignore writes.
            If _question.Base.BaseQuestionType = TTQuestionType.ShortAnswer Then
                Dim q As ShortAnswerQuestion = _question.Base
                ' With no keywords this declares an array with upper bound -1, which is empty, so
                ' Join returns "".
                Dim key(q.KeywordCount - 1) As String
                For k As Integer = 0 To q.KeywordCount - 1
                    key(k) = q.Keywords(k)
                Next
                ' Keywords are joined with "; ", but the setter splits on ";" alone, so a leading
                ' space on each later keyword is passed to SetKeywords as typed.
                Return Join(key, "; ")
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            If _question.Base.BaseQuestionType = TTQuestionType.ShortAnswer Then
                Dim q As ShortAnswerQuestion = _question.Base
                ' Only on the step from no keywords to some does the keyword value type become
                ' Correct, so new keywords score as correct; an existing setting is left alone
                ' after that.
                If q.KeywordCount = 0 And value <> "" Then
                    q.ScoringInfo.KeywordValueType = TTValueType.Correct
                End If
                q.SetKeywords(Split(value, ";"))
                q.Parent.MakeDirty()
                NotifyPropertyChanged("Keywords")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Display position, used by TextWithIndex; writes of the same value raise nothing.
    ''' </summary>
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal Value As Integer)
            If Value <> _index Then
                _index = Value
                NotifyPropertyChanged("Index")
            End If
        End Set
    End Property

    ''' <summary>
    ''' True/False questions hold True as answer 0 and False as answer 1, the order
    ''' AddQuestionBasedonBladeType creates them in. IsTrue, IsFalse and IsNeither act as a radio
    ''' group: writing False does nothing, and writing True sets both answers and raises all three
    ''' notices so the other two refresh.
    ''' </summary>
    Public Property IsTrue() As Boolean
        Get
            If _question.Base.BaseQuestionType <> TTQuestionType.SingleResponse Then
                Return False
            End If
            ' Held as Object so Answers is reached by late binding on whatever runtime object the
            ' interface wraps.
            Dim q As Object = _question
            Return q.Answers(0).ValueType = TTValueType.Correct
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Dim q As Object = _question
                q.Answers(0).ValueType = TTValueType.Correct
                q.Answers(1).ValueType = TTValueType.Incorrect
                q.Base.Parent.MakeDirty()
                NotifyPropertyChanged("IsTrue")
                NotifyPropertyChanged("IsFalse")
                NotifyPropertyChanged("IsNeither")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as IsTrue with the roles swapped: answer 1 becomes Correct and answer 0
    ''' Incorrect.
    ''' </summary>
    Public Property IsFalse() As Boolean
        Get
            If _question.Base.BaseQuestionType <> TTQuestionType.SingleResponse Then
                Return False
            End If
            Dim q As Object = _question
            Return q.Answers(1).ValueType = TTValueType.Correct
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Dim q As Object = _question
                q.Answers(1).ValueType = TTValueType.Correct
                q.Answers(0).ValueType = TTValueType.Incorrect
                q.Base.Parent.MakeDirty()
                NotifyPropertyChanged("IsTrue")
                NotifyPropertyChanged("IsFalse")
                NotifyPropertyChanged("IsNeither")
            End If
        End Set
    End Property

    Public Property IsNeither() As Boolean
        Get
            If _question.Base.BaseQuestionType <> TTQuestionType.SingleResponse Then
                Return False
            End If
            Dim q As Object = _question
            ' True when neither answer is Correct, e.g. both NoValue, or both Incorrect.
            Return Not (q.Answers(1).ValueType = TTValueType.Correct Or q.Answers(0).ValueType = TTValueType.Correct)
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Dim q As Object = _question
                ' Neither answer is marked, so the question has no correct answer at all.
                q.Answers(1).ValueType = TTValueType.NoValue
                q.Answers(0).ValueType = TTValueType.NoValue
                q.Base.Parent.MakeDirty()
                NotifyPropertyChanged("IsTrue")
                NotifyPropertyChanged("IsFalse")
                NotifyPropertyChanged("IsNeither")
            End If
        End Set
    End Property

    Public ReadOnly Property IsGrouped() As Boolean
        Get
            Return _question.Base.Group IsNot Nothing
        End Get
    End Property


    Public ReadOnly Property HasStandards() As Boolean
        Get
            Return _question.Base.Standards.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Only stores the question; no notices are raised until a property changes.
    ''' </summary>
    Public Sub New(ByVal question As ITTQuestion)
        _question = question

    End Sub

    Public ReadOnly Property Question() As ITTQuestion
        Get
            Return _question
        End Get
    End Property

    Private Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub


    Public ReadOnly Property AllowTypeChange() As Boolean
        Get
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Shown value is the stored limit minus 2, and the setter adds 2 back: a stored limit of 3
    ''' shows as 1, and typing 1 stores 3. Only SingleResponse base types are read; others show 0.
    ''' </summary>
    Public Property ResponseLimit As Integer
        Get
            If _question.Base.BaseQuestionType = TTQuestionType.SingleResponse Then
                Dim q As MultiChoiceQuestion = _question.Base
                Return q.ResponseLimit - 2
            End If
            Return 0
        End Get
        Set(ByVal value As Integer)
            ' Precondition: the base must be a MultiChoiceQuestion, or this conversion throws at
            ' run time.
            Dim q As MultiChoiceQuestion = _question.Base
            'the property works with +2 on both shown and actual value
            value = value + 2
            ' Equal values leave the question untouched and raise nothing.
            If value <> q.ResponseLimit Then
                q.ResponseLimit = value
                q.Parent.MakeDirty()
                NotifyPropertyChanged("ResponseLimit")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same offset of 2 as ResponseLimit: 4 stored matches show as 2. The getter tests
    ''' TPQuestionType rather than BaseQuestionType.
    ''' </summary>
    Public Property MatchCount As Integer
        Get
            If _question.Base.TPQuestionType = TTQuestionType.Matching Then
                Dim q As MatchingQuestion = _question.Base
                Return q.MatchCount - 2
            End If
            Return 0
        End Get
        Set(ByVal value As Integer)
            value = value + 2
            Dim q As MatchingQuestion = _question.Base
            ' The new count is written to ResponseLimit, offset by 2 as above.
            q.ResponseLimit = value
            q.Parent.MakeDirty()
            ' Assigning CorrectText to itself re-parses the current match text through
            ' SetMatchingCorrectText, so every match index gets an answer again, with answer 0 for
            ' any index that has no parsed entry.
            Me.CorrectText = Me.CorrectText
            NotifyPropertyChanged("MatchCount")
        End Set
    End Property

    ''' <summary>
    ''' Reads the limit raw, without the offset ResponseLimit applies; the empty setter throws away
    ''' bound writes.
    ''' </summary>
    Public Property ResponseCount As Integer
        Get
            If _question.Base.BaseQuestionType = TTQuestionType.SingleResponse Then
                Dim q As Object = _question
                Return q.MultichoiceBase.ResponseLimit
            End If
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Shown value is the answer count minus 1, and the setter adds 1 back: 5 answers show as 4,
    ''' and typing 4 aims for 5. An unchanged count does nothing and raises no notices.
    ''' </summary>
    Public Property AnswerCount() As Integer
        Get
            If _question.Base.BaseQuestionType = TTQuestionType.SingleResponse Then
                Dim q As Object = _question
                Return q.AnswerCount - 1
            End If
            Return 0
        End Get
        Set(ByVal value As Integer)
            _ignoreQuestionPropertyChange = True
            value = value + 1

            Dim q As Object = _question
            If q.AnswerCount < value Then
                Dim baseQuestion As MultiChoiceQuestion = _question.Base
                ' New answers get Incorrect when a correct answer already exists and NoValue
                ' otherwise, so the question stays either fully marked or fully unmarked.
                While baseQuestion.AnswerCount < value
                    If baseQuestion.HasCorrectAnswer() Then
                        baseQuestion.AddAnswer(MultiChoiceQuestion.EmptyAnswerText, TTValueType.Incorrect)
                    Else
                        baseQuestion.AddAnswer(MultiChoiceQuestion.EmptyAnswerText, TTValueType.NoValue)
                    End If

                End While
                baseQuestion.Parent.MakeDirty()
                NotifyPropertyChanged("AnswerCount")
                NotifyPropertyChanged("CorrectText")
                NotifyPropertyChanged("CorrectTextColor")

            ElseIf q.AnswerCount > value Then
                Dim baseQuestion As MultiChoiceQuestion = _question.Base
                Dim hadCorrectAnswer As Boolean = baseQuestion.HasCorrectAnswer()
                While baseQuestion.AnswerCount > value
                    ' Removes the answer at position value on each pass until the count equals
                    ' value, e.g. 6 answers with target 4 takes two passes.
                    baseQuestion.RemoveAnswer(value)
                End While
                ' If the trimmed answers held every correct mark, the rest are reset to NoValue so
                ' the question is not left with only Incorrect marks.
                If hadCorrectAnswer And Not baseQuestion.HasCorrectAnswer() Then
                    For a As Integer = 0 To baseQuestion.AnswerCount - 1
                        baseQuestion.Answers(a).ValueType = TTValueType.NoValue
                    Next
                End If
                baseQuestion.Parent.MakeDirty()
                NotifyPropertyChanged("AnswerCount")
                NotifyPropertyChanged("CorrectText")
                NotifyPropertyChanged("CorrectTextColor")
            End If
            _ignoreQuestionPropertyChange = False
        End Set
    End Property


    ''' <summary>
    ''' E.g. Index 3 and text "Capital?" give "3. Capital?".
    ''' </summary>
    Public ReadOnly Property TextWithIndex() As String
        Get
            Return Me.Index & ". " & Me.Text
        End Get
    End Property

    Public ReadOnly Property Text() As String
        Get
            ' An empty question shows the localized placeholder instead.
            If _question.Text = "" Then
                Return Localization.EnterQuestionText
            End If
            ' CR and LF each become a space so the text fits on one line; "a" CR LF "b" gives "a
            ' b" with two spaces, because Trim only strips the ends.
            Dim questionText As String = Replace(_question.Text, ControlChars.Cr, " ")
            questionText = Replace(questionText, ControlChars.Lf, " ")
            Return Trim(questionText)
        End Get
    End Property

    ''' <summary>
    ''' Numeric questions have four modes: None, CorrectOnly, RangeOnly and CorrectAndRange. Minimum
    ''' and maximum are shown only in the two range modes; otherwise the getter returns "".
    ''' </summary>
    Public Property MaxValue() As String
        Get
            If _question.Base.BaseQuestionType = TTQuestionType.Numeric Then
                Dim q As NumericResponseQuestion = _question.Base
                If q.NumericValueType = NumericResponseValueType.RangeOnly OrElse q.NumericValueType = NumericResponseValueType.CorrectAndRange Then
                    Return q.MaximumValue
                End If
                Return ""
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            Dim q As NumericResponseQuestion = _question.Base
            ' A lone minus sign, with or without spaces around it, is stored as 0, so typing a
            ' negative number is accepted while only "-" has been entered.
            If Trim(value) = "-" Then
                value = "0"
            End If
            ' Clearing the field drops the range part of the mode: CorrectAndRange becomes
            ' CorrectOnly and RangeOnly becomes None.
            If value = "" Then
                If q.NumericValueType = NumericResponseValueType.CorrectAndRange Then
                    q.NumericValueType = NumericResponseValueType.CorrectOnly
                ElseIf q.NumericValueType = NumericResponseValueType.RangeOnly Then
                    q.NumericValueType = NumericResponseValueType.None
                End If
            ElseIf IsNumeric(value) Then
                Try
                    ' E.g. CorrectOnly with accepted value 5 and 10 typed here gives
                    ' CorrectAndRange with maximum 10 and minimum 5.
                    If q.NumericValueType = NumericResponseValueType.CorrectOnly Then
                        q.NumericValueType = NumericResponseValueType.CorrectAndRange
                        q.MaximumValue = value
                        q.MinimumValue = q.AcceptableValue
                    ElseIf q.NumericValueType = NumericResponseValueType.None Then
                        q.NumericValueType = NumericResponseValueType.RangeOnly
                        q.ScoringInfo.KeywordValueType = TTValueType.Correct
                        q.MinimumValue = value
                        q.MaximumValue = value
                    End If
                    ' Any thrown exception is caught and ignored; whatever was set before the
                    ' throw stays. Non-numeric text skips all of this but still marks the session
                    ' dirty and raises notices.
                    q.MaximumValue = value
                Catch ex As Exception

                End Try
            End If
            q.Parent.MakeDirty()
            ' All three numeric fields are re-read, because a mode change can show or hide the
            ' other two.
            NotifyPropertyChanged("AccValue")
            NotifyPropertyChanged("MaxValue")
            NotifyPropertyChanged("MinValue")
        End Set
    End Property

    ''' <summary>
    ''' Mirror of MaxValue for the lower bound, with the same "-" rule and the same mode changes on
    ''' empty and numeric input.
    ''' </summary>
    Public Property MinValue() As String
        Get
            If _question.Base.BaseQuestionType = TTQuestionType.Numeric Then
                Dim q As NumericResponseQuestion = _question.Base
                If q.NumericValueType = NumericResponseValueType.RangeOnly OrElse q.NumericValueType = NumericResponseValueType.CorrectAndRange Then
                    Return q.MinimumValue
                End If
                Return ""
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            Dim q As NumericResponseQuestion = _question.Base
            If Trim(value) = "-" Then
                value = "0"
            End If
            If value = "" Then
                If q.NumericValueType = NumericResponseValueType.CorrectAndRange Then
                    q.NumericValueType = NumericResponseValueType.CorrectOnly
                ElseIf q.NumericValueType = NumericResponseValueType.RangeOnly Then
                    q.NumericValueType = NumericResponseValueType.None
                End If
            ElseIf IsNumeric(value) Then
                Try
                    ' E.g. CorrectOnly with accepted value 5 and 2 typed here gives
                    ' CorrectAndRange with minimum 2 and maximum 5.
                    If q.NumericValueType = NumericResponseValueType.CorrectOnly Then
                        q.NumericValueType = NumericResponseValueType.CorrectAndRange
                        q.MinimumValue = value
                        q.MaximumValue = q.AcceptableValue
                    ElseIf q.NumericValueType = NumericResponseValueType.None Then
                        q.MinimumValue = value
                        q.MaximumValue = value
                        q.NumericValueType = NumericResponseValueType.RangeOnly
                        q.ScoringInfo.KeywordValueType = TTValueType.Correct
                    End If
                    q.MinimumValue = value
                Catch ex As Exception

                End Try
            End If
            q.Parent.MakeDirty()
            NotifyPropertyChanged("AccValue")
            NotifyPropertyChanged("MaxValue")
            NotifyPropertyChanged("MinValue")
        End Set
    End Property


    ''' <summary>
    ''' The accepted value is shown only in CorrectOnly and CorrectAndRange.
    ''' </summary>
    Public Property AccValue() As String
        Get
            If _question.Base.BaseQuestionType = TTQuestionType.Numeric Then
                Dim q As NumericResponseQuestion = _question.Base
                If q.NumericValueType = NumericResponseValueType.CorrectOnly OrElse q.NumericValueType = NumericResponseValueType.CorrectAndRange Then
                    Return q.AcceptableValue
                End If
                Return ""
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            Dim q As NumericResponseQuestion = _question.Base
            If Trim(value) = "-" Then
                value = "0"
            End If

            ' Clearing drops the correct-value part of the mode: CorrectAndRange becomes RangeOnly
            ' and CorrectOnly becomes None.
            If value = "" Then
                If q.NumericValueType = NumericResponseValueType.CorrectAndRange Then
                    q.NumericValueType = NumericResponseValueType.RangeOnly
                ElseIf q.NumericValueType = NumericResponseValueType.CorrectOnly Then
                    q.NumericValueType = NumericResponseValueType.None
                End If
            ElseIf IsNumeric(value) Then
                Try
                    ' Adding a value to a range-only question keeps its range and adds the
                    ' accepted value; from None, the keyword value type is also set to Correct.
                    If q.NumericValueType = NumericResponseValueType.RangeOnly Then
                        q.NumericValueType = NumericResponseValueType.CorrectAndRange
                    ElseIf q.NumericValueType = NumericResponseValueType.None Then
                        q.NumericValueType = NumericResponseValueType.CorrectOnly
                        q.ScoringInfo.KeywordValueType = TTValueType.Correct
                    End If
                    q.AcceptableValue = value
                Catch ex As Exception

                End Try
            End If
            q.Parent.MakeDirty()
            NotifyPropertyChanged("AccValue")
            NotifyPropertyChanged("MaxValue")
            NotifyPropertyChanged("MinValue")
        End Set
    End Property

    ''' <summary>
    ''' Joins the bullet of each correct answer with "; ", e.g. if answers 1 and 3 are correct and
    ''' GetBullet gives B and D, the result is "B; D". As a side effect it refreshes
    ''' _currentCorrectText, so every read of CorrectText updates the cache.
    ''' </summary>
    Private Function GetMultiChoiceCorrectText() As String

        Dim correctanswers As String = ""
        Dim mc As Object = _question
        Dim q As MultiChoiceQuestion = _question.Base
        For A As Integer = 0 To mc.AnswerCount - 1
            If mc.Answers(A).IsCorrect Then
                If correctanswers <> "" Then
                    correctanswers &= "; "
                End If
                correctanswers &= q.GetBullet(A)
            End If
        Next
        _currentCorrectText = correctanswers
        Return correctanswers
    End Function

    ''' <summary>
    ''' Parses typed bullets into answer marks. Trims the input and treats the localized placeholder
    ''' as empty.
    ''' </summary>
    Private Sub SetMultiChoiceCorrectText(ByVal value As String)

        Dim correct As String = ""
        Dim mc As Object = _question
        Dim q As MultiChoiceQuestion = _question.Base
        value = Trim(value)
        If value = Localization.CorrectAnswers Then
            value = ""
        End If
        ' Puts a space after each character so every character becomes its own token, except a "1"
        ' directly followed by "0", which is dropped. "13" gives tokens 1 and 3, "10" gives the
        ' single token 0, and "110" gives 1 and 0.
        For A As Integer = 0 To value.Length - 1
            If value(A) = "1" Then
                If A < value.Length - 1 Then
                    'we don't want the extra zeros no matter what base the answers are listed with
                    If value(A + 1) = "0" Then
                        Continue For
                    End If
                    correct &= value(A) & " "
                Else
                    correct &= value(A) & " "
                End If
            Else
                correct &= value(A) & " "
            End If
        Next
        ' E.g. "A, C" becomes "A ,  C " before the split, leaving A and C.
        Dim correctAnswers As String() = correct.Split(DELIMITERS.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
        correct = ""
        Dim hadCorrectAnswer As Boolean
        If correctAnswers.Length > 0 Then
            ' Filters out tokens that name no existing answer, and for one-based numeric bullets
            ' maps a token "0" to "10".
            UpdateCorrectAnswers(correctAnswers, q.BulletStyle, mc.AnswerCount)
        End If
        ' No valid tokens with a non-empty cached text means the user cleared the field: every
        ' mark is reset to NoValue, but only if some answer was Correct.
        If correctAnswers.Length = 0 And _currentCorrectText <> "" Then
            hadCorrectAnswer = False
            'set all false only if there was correct before
            For A As Integer = 0 To mc.AnswerCount - 1
                If mc.Answers(A).IsCorrect Then
                    hadCorrectAnswer = True
                    Exit For
                End If
            Next
            If hadCorrectAnswer Then
                For A As Integer = 0 To mc.AnswerCount - 1
                    mc.Answers(A).ValueType = TTValueType.NoValue
                Next
            End If
        Else

            ' Otherwise each answer whose bullet string appears among the tokens becomes Correct
            ' and every other one Incorrect. Nothing changes when there are no tokens and the
            ' cache was empty, so an unmarked question stays unmarked.
            For A As Integer = 0 To mc.AnswerCount - 1
                If correctAnswers.Length > 0 Then
                    If Array.IndexOf(correctAnswers, q.GetBullet(A)) > -1 Then
                        mc.Answers(A).ValueType = TTValueType.Correct
                    Else
                        mc.Answers(A).ValueType = TTValueType.Incorrect
                    End If
                End If
            Next
        End If

        ' Reading CorrectText rebuilds the cache and may update the text color through the getter.
        _currentCorrectText = Me.CorrectText
    End Sub

    ''' <summary>
    ''' Builds the same "; "-joined keyword list that the Keywords getter returns.
    ''' </summary>
    Public Function GetShortAnswerCorrectText() As String
        Dim correct As String = ""
        Dim q As ShortAnswerQuestion = _question.Base
        For k As Integer = 0 To q.KeywordCount - 1
            If k <> 0 Then
                correct &= "; "
            End If
            correct &= q.Keywords(k)
        Next
        Return correct
    End Function

    ''' <summary>
    ''' For each match, finds the answer it points to by reference and adds that answer's bullet;
    ''' matches are joined with "; ". When no answer is the same object, the first answer's bullet
    ''' is used.
    ''' </summary>
    Public Function GetMatchingCorrectText() As String
        Dim correctText As String = ""
        Dim mc As Object = _question
        Dim q As MatchingQuestion = _question.Base
        For A As Integer = 0 To q.MatchCount - 1
            If correctText <> "" Then
                correctText &= "; "
            End If
            For s As Integer = 0 To mc.AnswerCount - 1
                ' Is compares references, so an answer that equals the match's answer but is a
                ' different object does not count.
                If mc.Answers(s) Is q.Match(A).Answer Then
                    correctText &= q.GetBullet(s)
                    Exit For
                End If
                ' Reached only on the last pass without a hit, so the first answer's bullet stands
                ' in for an unresolved match.
                If s = mc.AnswerCount - 1 Then
                    correctText &= q.GetBullet(0)
                    Exit For
                End If
            Next
        Next
        Return correctText
    End Function

    ''' <summary>
    ''' Assigns typed bullets to matches by position: token i goes to match i. Input is cleaned the
    ''' same way as for multiple choice.
    ''' </summary>
    Public Sub SetMatchingCorrectText(ByVal value As String)
        Dim mc As Object = _question
        Dim q As MatchingQuestion = _question.Base
        Dim correct As String = ""
        value = Trim(value)
        If value = Localization.CorrectAnswers Then
            value = ""
        End If
        For A As Integer = 0 To value.Length - 1
            If value(A) = "1" Then
                If A < value.Length - 1 Then
                    'we don't want the extra zeros no matter what base the answers are listed with
                    If value(A + 1) = "0" Then
                        Continue For
                    End If
                    correct &= value(A) & " "
                Else
                    correct &= value(A) & " "
                End If
            Else
                correct &= value(A) & " "
            End If
        Next
        Dim correctAnswers As String() = correct.Split(DELIMITERS.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
        If correctAnswers.Length > 0 Then
            UpdateCorrectAnswers(correctAnswers, q.BulletStyle, mc.AnswerCount)
        End If

        ' Since invalid tokens were already removed, later tokens move up: with letter bullets "A
        ' Z B" leaves A and B, so match 0 gets answer 0 and match 1 gets answer 1.
        For Index As Integer = 0 To q.MatchCount - 1
            Dim newAnswerIndex As Integer = -1
            Dim newAnswer As TTAnswer = Nothing
            If correctAnswers.Length > Index Then
                newAnswerIndex = GetAnswerIndex(correctAnswers(Index), q.BulletStyle)
            End If
            ' A missing or out-of-range token gives answer 0 for that match; the match's text and
            ' HTML are passed back unchanged.
            If newAnswerIndex > -1 And newAnswerIndex < mc.AnswerCount Then
                newAnswer = mc.Answers(newAnswerIndex)
            Else
                newAnswer = mc.Answers(0)
            End If
            q.SetMatch(Index, q.Match(Index).Text, q.Match(Index).HTML, newAnswer)
        Next
    End Sub

    ''' <summary>
    ''' Keeps order and duplicates, dropping only tokens that name no answer, e.g. with 4 answers
    ''' and letter bullets "A E A" becomes "A A".
    ''' </summary>
    Private Sub UpdateCorrectAnswers(ByRef correctAnswers As String(), ByVal bulletStyle As TTBulletStyle, ByVal answerCount As Integer)

        Dim validAnswers As New ArrayList
        For Index As Integer = 0 To correctAnswers.Length - 1
            Dim newAnswer As String = correctAnswers(Index)

            ' With one-based numeric bullets, a typed 0 stands for 10, the tenth answer (index 9).
            ' With zero-based numeric bullets, a typed 10 stands for 0, the first answer.
            If (newAnswer = "0") And bulletStyle = TTBulletStyle.NUMERIC Then
                newAnswer = "10"
            ElseIf newAnswer = "10" And bulletStyle = TTBulletStyle.NUMERIC_ZERO Then
                newAnswer = "0"
            End If
            Dim newAnswerIndex As Integer = GetAnswerIndex(newAnswer, bulletStyle)
            ' -1 or an index at or beyond answerCount means the bullet names no existing answer.
            If newAnswerIndex <> -1 AndAlso newAnswerIndex < answerCount Then
                validAnswers.Add(newAnswer)
            End If
        Next
        ' ByRef, so the caller's array is replaced by the filtered one.
        correctAnswers = CType(validAnswers.ToArray(GetType(String)), String())
    End Sub

    ''' <summary>
    ''' Maps one typed bullet to a zero-based answer index, or to -1 when the bullet is empty or
    ''' unknown. Letters A to J map to 0 to 9 in either case because of ToUpper, and other letters
    ''' give -1. For the numeric styles an entry that is not a number, such as a letter, also gives -1.
    ''' </summary>
    Private Function GetAnswerIndex(ByVal matchIndex As String, ByVal bulletStyle As TTBulletStyle) As Integer
        If matchIndex = "" Then
            Return -1
        End If
        ' The letter cases below are upper case, so lower-case typed letters match as well.
        matchIndex = matchIndex.ToUpper
        Dim foundIndex As Integer = -1
        Select Case bulletStyle
            Case TTBulletStyle.NUMERIC_ZERO
                If IsNumeric(matchIndex) Then foundIndex = CInt(matchIndex)
            Case TTBulletStyle.NUMERIC
                ' One-based: typed 3 is index 2, and the 10 that a typed 0 was mapped to becomes
                ' index 9.
                If IsNumeric(matchIndex) Then foundIndex = CInt(matchIndex) - 1
            Case TTBulletStyle.ALPHA_LOWER, TTBulletStyle.ALPHA_UPPER

                Select Case matchIndex
                    Case "A"
                        foundIndex = 0
                    Case "B"
                        foundIndex = 1
                    Case "C"
                        foundIndex = 2
                    Case "D"
                        foundIndex = 3
                    Case "E"
                        foundIndex = 4
                    Case "F"
                        foundIndex = 5
                    Case "G"
                        foundIndex = 6
                    Case "H"
                        foundIndex = 7
                    Case "I"
                        foundIndex = 8
                    Case "J"
                        foundIndex = 9
                End Select
        End Select
        Return foundIndex
    End Function

    Public Property CorrectText() As String
        Get
            ' Only SingleResponse, ShortAnswer and Matching have correct text; any other type
            ' shows "" and ignores writes.
            Select Case _question.TPQuestionType
                Case TTQuestionType.SingleResponse
                    Dim sCorrectText As String = GetMultiChoiceCorrectText()
                    ' The getter also sets the color: gray placeholder when nothing is correct and
                    ' the field lacks focus, black otherwise. Because it can raise
                    ' CorrectTextColor, reading CorrectText has side effects.
                    If sCorrectText = "" AndAlso Not HasCorrectFocus Then
                        sCorrectText = Localization.CorrectAnswers
                        Me.SetCorrectTextGray()
                    Else
                        Me.SetCorrectTextBlack()
                    End If
                    Return sCorrectText
                Case TTQuestionType.ShortAnswer
                    Return GetShortAnswerCorrectText()
                Case TTQuestionType.Matching
                    Return GetMatchingCorrectText()
            End Select
            Return ""
        End Get
        Set(ByVal value As String)
            Select Case _question.TPQuestionType
                Case TTQuestionType.SingleResponse
                    SetMultiChoiceCorrectText(value)
                    _question.Base.Parent.MakeDirty()
                    NotifyPropertyChanged("CorrectText")
                    NotifyPropertyChanged("CorrectTextColor")
                Case TTQuestionType.ShortAnswer
                    Dim st As ShortAnswerQuestion = _question.Base
                    ' Splits on ";" as the Keywords setter does, but does not set the keyword
                    ' value type and raises CorrectText rather than Keywords.
                    st.SetKeywords(Split(value, ";"))
                    _question.Base.Parent.MakeDirty()
                    NotifyPropertyChanged("CorrectText")
                Case TTQuestionType.Matching
                    SetMatchingCorrectText(value)
                    _question.Base.Parent.MakeDirty()
                    NotifyPropertyChanged("CorrectText")
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Only SingleResponse questions can show gray; all other types always show black.
    ''' </summary>
    Public ReadOnly Property CorrectTextColor() As String
        Get
            If _question.TPQuestionType = TTQuestionType.SingleResponse Then
                Return _correctTextColor
            End If
            Return "Black"
        End Get
    End Property

    ''' <summary>
    ''' Raises only on an actual change, which matters because the CorrectText getter calls this and
    ''' the gray variant on every read.
    ''' </summary>
    Public Sub SetCorrectTextBlack()
        If _correctTextColor = "Black" Then
            Return
        End If
        _correctTextColor = "Black"
        NotifyPropertyChanged("CorrectTextColor")
    End Sub
    Public Sub SetCorrectTextGray()
        If _correctTextColor = "Gray" Then
            Return
        End If
        _correctTextColor = "Gray"
        NotifyPropertyChanged("CorrectTextColor")
    End Sub

    Public Property Selected() As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal Value As Boolean)
            If Value <> _selected Then
                ' Selecting a blade collapses whichever other blade is expanded; deselecting
                ' collapses nothing.
                If Value AndAlso Not _expanded Is Nothing AndAlso Not Me Is _expanded Then
                    _expanded.Expanded = False
                End If
                _selected = Value
                If _selected Then
                    RaiseEvent SelectedChanged(Me)
                End If
                Me.NotifyPropertyChanged("Selected")
            End If
        End Set
    End Property

    Public Property Expanded() As Boolean
        Get
            If _expanded Is Me Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal Value As Boolean)
            ' Collapsing acts only on the blade that is currently expanded; calling it on any
            ' other blade is a no-op.
            If Value = False Then
                If Me Is _expanded Then
                    _expanded = Nothing
                    Me.NotifyPropertyChanged("Expanded")
                End If
            ElseIf Not Me Is _expanded Then
                ' Collapses the previous holder through its own setter so that blade raises its
                ' own Expanded notice.
                If Not _expanded Is Nothing Then
                    _expanded.Expanded = False
                End If
                _expanded = Me
                Me.NotifyPropertyChanged("Expanded")
            End If
        End Set
    End Property

    Public Property QuestionType() As QuestionBladeType
        Get
            ' SingleResponse covers three editor types: GroupAssignment is checked first, so it
            ' wins over TrueFalse if both flags are set. Types not listed fall back to
            ' MULTIPLE_CHOICE.
            Select Case _question.Base.TPQuestionType
                Case TTQuestionType.SingleResponse
                    If _question.Base.GroupAssignment Then
                        Return QuestionBladeType.GROUP_ASSIGNMENT
                    End If
                    Dim q As MultiChoiceQuestion = _question.Base
                    If q.TrueFalse = True Then
                        Return QuestionBladeType.TRUE_FALSE
                    End If
                    Return QuestionBladeType.MULTIPLE_CHOICE
                Case TTQuestionType.ShortAnswer
                    Return QuestionBladeType.SHORT_ANSWER
                Case TTQuestionType.M2M
                    Return QuestionBladeType.MOMENT2_MOMENT
                Case TTQuestionType.Matching
                    Return QuestionBladeType.MATCHING
                Case TTQuestionType.Numeric
                    Return QuestionBladeType.NUMERIC_RESPONSE
                Case TTQuestionType.Essay
                    Return QuestionBladeType.ESSAY
                Case TTQuestionType.PriorityRanking
                    Return QuestionBladeType.PRIORITY_RANKING
            End Select
            Return QuestionBladeType.MULTIPLE_CHOICE
        End Get
        Set(ByVal value As QuestionBladeType)
            ' A changed type replaces the underlying question through ChangeQuestionType rather
            ' than editing it in place.
            If value <> Me.QuestionType Then
                ChangeQuestionType(value)
                _question.Base.Parent.MakeDirty()
                NotifyPropertyChanged("QuestionType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ignores its argument; it only makes bindings re-read the current type without changing
    ''' anything.
    ''' </summary>
    Public Sub ForceQuestionType(ByVal value As QuestionBladeType)
        NotifyPropertyChanged("QuestionType")
    End Sub

    ''' <summary>
    ''' Copies text, HTML and files of each answer. With keepScores, value types and overridden
    ''' points are kept as well; otherwise every copy starts as NoValue.
    ''' </summary>
    Private Shared Sub CopyAnswers(ByVal source As MultiChoiceQuestion, ByVal dest As MultiChoiceQuestion, Optional ByVal keepScores As Boolean = False)
        Dim dAnswer As TTAnswer
        Dim oldAnswer As TTAnswer
        For Each oldAnswer In source.Answers
            If keepScores Then
                dAnswer = dest.AddAnswer(oldAnswer.Text, oldAnswer.ValueType)
                If oldAnswer.IsOverriden Then
                    dAnswer.SetPoints(oldAnswer.Points)
                End If
            Else
                dAnswer = dest.AddAnswer(oldAnswer.Text, TTValueType.NoValue)
            End If
            dAnswer.HTML = oldAnswer.HTML
            For Each file As String In oldAnswer.Files
                dAnswer.AddFile(file)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Creates a question of the given editor type in the session and returns it, or returns
    ''' Nothing for an unknown type before anything is added. When baseQuestion is given, content,
    ''' answers and settings come from it; otherwise the session template supplies the defaults.
    ''' </summary>
    Public Shared Function AddQuestionBasedonBladeType(ByVal session As TTSession, ByVal bladeType As QuestionBladeType, Optional ByVal baseQuestion As TTQuestion = Nothing) As Lorvonia.TTSessionLibrary.TTQuestion
        Dim question As TTQuestion = Nothing
        Dim mcq As MultiChoiceQuestion = Nothing

        Dim baseMCQ As MultiChoiceQuestion = Nothing
        If Not baseQuestion Is Nothing AndAlso baseQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
            baseMCQ = CType(baseQuestion, MultiChoiceQuestion)
        End If
        Select Case bladeType
            Case QuestionBladeType.MULTIPLE_CHOICE
                ' Multiple choice, group assignment and True/False are all created as single-response
                ' questions and told apart by the GroupAssignment and TrueFalse flags.
                question = session.AddQuestion(TTQuestionType.SingleResponse)
                mcq = question
                mcq.GroupAssignment = False
                mcq.TrueFalse = False
                mcq.ResponseLimit = 1
            Case QuestionBladeType.SHORT_ANSWER
                question = session.AddQuestion(TTQuestionType.ShortAnswer)
            Case QuestionBladeType.NUMERIC_RESPONSE
                question = session.AddQuestion(TTQuestionType.Numeric)
            Case QuestionBladeType.ESSAY
                question = session.AddQuestion(TTQuestionType.Essay)
            Case QuestionBladeType.MOMENT2_MOMENT
                question = session.AddQuestion(TTQuestionType.M2M)
            Case QuestionBladeType.MATCHING
                question = session.AddQuestion(TTQuestionType.Matching)
                mcq = question
                mcq.ResponseLimit = 2
                mcq.AllowDuplicates = True
            Case QuestionBladeType.PRIORITY_RANKING
                question = session.AddQuestion(TTQuestionType.PriorityRanking)
                mcq = question
                mcq.ResponseLimit = 3
            Case QuestionBladeType.GROUP_ASSIGNMENT
                question = session.AddQuestion(TTQuestionType.SingleResponse)
                mcq = question
                question.GroupAssignment = True
                mcq.ResponseLimit = 1
                mcq.AllowDuplicates = False
            Case QuestionBladeType.TRUE_FALSE
                question = session.AddQuestion(TTQuestionType.SingleResponse)
                mcq = question
                mcq.TrueFalse = True
                mcq.ClearAnswers()
                mcq.AddAnswer(Localization.TrueText, TTValueType.NoValue)
                mcq.AddAnswer(Localization.FalseText, TTValueType.NoValue)
                mcq.ResponseLimit = 1
                mcq.AllowDuplicates = False
            Case Else
                Return Nothing
        End Select
        ' The template is applied first, so the placeholder text and the settings copied below
        ' overwrite what it set.
        question.ApplyTemplate()
        question.Text = Localization.EnterQuestionText

        If Not mcq Is Nothing Then
            mcq.GroupName = ""
            mcq.IncludeinParticipantList = False
            ' Plain multiple choice copies answers, bullet style and limit. Answer marks survive
            ' only when the source was True/False; from other single-response types they are
            ' reset.
            If bladeType = QuestionBladeType.MULTIPLE_CHOICE Then
                If Not baseMCQ Is Nothing Then
                    mcq.BulletStyle = baseMCQ.BulletStyle
                    CopyAnswers(baseMCQ, mcq, baseMCQ.TrueFalse)
                    mcq.ResponseLimit = baseMCQ.ResponseLimit
                End If
            Else
                ' The other answer-based types start with all-or-nothing scoring off. A True/False
                ' target keeps its fresh True and False answers and takes only the bullet style.
                mcq.AllOrNothingScoring = False
                If Not baseMCQ Is Nothing Then
                    mcq.BulletStyle = baseMCQ.BulletStyle
                    If Not mcq.TrueFalse Then
                        CopyAnswers(baseMCQ, mcq)
                        If Not mcq.TrueFalse Then
                            ' Group assignment always allows one response. Priority ranking and
                            ' matching take the source limit, but a limit below 2 becomes 3 for
                            ' ranking and 2 for matching.
                            If mcq.GroupAssignment Then
                                mcq.ResponseLimit = 1
                            ElseIf mcq.TPQuestionType = TTQuestionType.PriorityRanking Then
                                mcq.ResponseLimit = baseMCQ.ResponseLimit
                                If mcq.ResponseLimit < 2 Then
                                    mcq.ResponseLimit = 3
                                End If
                            Else
                                mcq.ResponseLimit = baseMCQ.ResponseLimit
                                If mcq.ResponseLimit < 2 Then
                                    mcq.ResponseLimit = 2
                                End If
                            End If
                            If mcq.TPQuestionType = TTQuestionType.Matching Then
                                mcq.AllOrNothingScoring = baseMCQ.AllOrNothingScoring
                            End If
                        End If

                    End If
                End If
            End If
            ' With no source, answers come from the template's NumberOfChoices, or 4 when there is
            ' no template; True/False keeps just its two answers.
            If baseMCQ Is Nothing Then
                mcq.BulletStyle = session.Template.BulletStyle
                If Not mcq.TrueFalse Then
                    Dim totalChoices As Integer
                    If Not session.Template Is Nothing Then
                        totalChoices = session.Template.NumberOfChoices
                    Else
                        totalChoices = 4
                    End If
                    For choice As Integer = 1 To totalChoices
                        mcq.AddAnswer(Localization.DefaultAnswerText, TTValueType.NoValue)
                    Next
                End If
            End If
        End If
        ' Every match starts with placeholder text, no HTML and the first answer as its pick.
        If bladeType = QuestionBladeType.MATCHING Then
            Dim m As MatchingQuestion = CType(mcq, MatchingQuestion)
            For match As Integer = 0 To m.MatchCount - 1
                m.Match(match).Text = Localization.DefaultMatchText
                m.Match(match).HTML = ""
                m.Match(match).Answer = m.Answers(0)
            Next
        End If
        ' SourceID and GUID come from two separate NewGuid calls, so they differ.
        question.SourceID = PublicMethods.ShowGUID(Guid.NewGuid())
        question.GUID = Guid.NewGuid()
        question.Anonymous = False

        If baseQuestion Is Nothing Then
            question.CountdownTimer = session.Template.CountdownTimer
            question.CountdownTime = session.Template.CountdownTime
            question.ScoringInfo.Correct = session.Template.CorrectValue
            question.ScoringInfo.Incorrect = session.Template.IncorrectValue
            question.UseCorrectAnswerIndicator = session.Template.CorrectAnswerIndicator
            question.ShowResults = session.Template.ShowResults
            question.ResponseGrid = session.Template.ResponseGrid
        Else
            ' Copying from the source overwrites the placeholder text set above and carries over
            ' scoring, timer, display settings, group and standards.
            question.Text = baseQuestion.Text
            question.HTML = baseQuestion.HTML
            For Each sFile As String In baseQuestion.Files
                question.AddFile(sFile)
            Next
            question.FirstResponseOnly = baseQuestion.FirstResponseOnly
            question.ScoringInfo.SpeedScoring = baseQuestion.ScoringInfo.SpeedScoring
            question.ScoringInfo.Correct = baseQuestion.ScoringInfo.Correct
            question.ScoringInfo.Incorrect = baseQuestion.ScoringInfo.Incorrect
            question.CountdownTimer = baseQuestion.CountdownTimer
            question.CountdownTime = baseQuestion.CountdownTime
            question.ShowResults = baseQuestion.ShowResults
            question.UseCorrectAnswerIndicator = baseQuestion.UseCorrectAnswerIndicator
            question.ResponseGrid = baseQuestion.ResponseGrid
            question.Group = baseQuestion.Group
            For Each standard As TTStandard In baseQuestion.Standards
                question.Standards.Add(standard)
            Next

        End If

        Return question
    End Function

    ''' <summary>
    ''' Replaces the wrapped question with one of another type, built from the old one. The new
    ''' question is added at the end of the session and moved into the old one's slot, which leaves
    ''' the old question one place later until Remove takes it out.
    ''' </summary>
    Public Sub ChangeQuestionType(ByVal value As QuestionBladeType)
        Dim index As Integer = 0
        Dim oldQuestion As TTQuestion = _question.Base
        Dim session As TTSession = _question.Base.Parent
        Dim newQuestion As TTQuestion = AddQuestionBasedonBladeType(session, value, oldQuestion)
        index = session.IndexOf(_question.Base)
        ' Depends on AddQuestion having appended the question as the last one.
        session.MoveQuestion(session.QuestionCount - 1, index)
        ' Reassigning the WithEvents field moves the PropertyChanged handler to the new question.
        _question = newQuestion
        For Each version As TTVersion In session.Versions
            index = version.IndexOf(oldQuestion)
            If index > -1 Then
                Dim oldMcVersion As TTVersionedMultiChoiceQuestion = Nothing
                If version.Questions(index).Base.BaseQuestionType = TTQuestionType.SingleResponse Then
                    oldMcVersion = version.Questions(index)
                End If
                ' In each version that held the old question, the new one is added and moved into
                ' the same slot.
                version.AddQuestion(newQuestion)
                version.MoveQuestion(version.QuestionCount - 1, index)
                If version.Questions(index).Base.BaseQuestionType = TTQuestionType.SingleResponse Then
                    'we need to map answers from versions now 
                    Dim newMcVersion As TTVersionedMultiChoiceQuestion = version.Questions(index)
                    ' The answer order of the old version carries over, except for True/False
                    ' targets, whose two answers are fixed.
                    If Not oldMcVersion Is Nothing AndAlso value <> QuestionBladeType.TRUE_FALSE Then
                        newMcVersion.MapAnswers(oldMcVersion.AnswerMap)
                    End If
                End If
                If version Is CObj(_question).Parent Then
                    _question = version.Questions(index)
                End If
            End If
        Next
        oldQuestion.Remove()

        ' Assigning CorrectText to itself re-parses the marks, which rebuilds the cache and sets
        ' the color for the new question.
        If newQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
            Me.CorrectText = Me.CorrectText
        End If

        _question.Base.Parent.MakeDirty()
        ' Every type-dependent field is raised, because the new type can show, hide or change any
        ' of them.
        NotifyPropertyChanged("AnswerCount")
        NotifyPropertyChanged("CorrectText")
        NotifyPropertyChanged("CorrectTextColor")
        NotifyPropertyChanged("ResponseLimit")

        NotifyPropertyChanged("MinValue")
        NotifyPropertyChanged("MaxValue")
        NotifyPropertyChanged("AccValue")

        If value = QuestionBladeType.TRUE_FALSE Then
            NotifyPropertyChanged("IsNeither")
        End If
    End Sub

    ''' <summary>
    ''' Relays the question's own notices under blade property names; other property names are
    ''' ignored.
    ''' </summary>
    Private Sub oQuestion_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _question.PropertyChanged
        If _ignoreQuestionPropertyChange = True Then
            Return
        End If
        Select Case e.PropertyName
            Case "Text"
                NotifyPropertyChanged("Text")
            Case "Answers"
                NotifyPropertyChanged("CorrectText")
                NotifyPropertyChanged("AnswerCount")
            ' ResponseLimit is relayed as MatchCount and CorrectText for matching, and as
            ' ResponseLimit for priority ranking; other types ignore it.
            Case "ResponseLimit"
                If _question.TPQuestionType = TTQuestionType.Matching Then
                    NotifyPropertyChanged("CorrectText")
                    NotifyPropertyChanged("MatchCount")
                ElseIf _question.TPQuestionType = TTQuestionType.PriorityRanking Then
                    NotifyPropertyChanged("ResponseLimit")
                End If
            Case "Keywords"
                NotifyPropertyChanged("Keywords")

        End Select
    End Sub

End Class
