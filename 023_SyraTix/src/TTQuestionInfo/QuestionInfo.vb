' Keeps module-wide state for moving through the current question list: a zero-based cursor into
' the list taken from a TTSession, and a separately settable index for the question being polled.
' A list must be supplied through InitializeQuestionInfo or ResetQuestionInfo before navigation
' does anything. Until then the getters return 0, empty text or -1, and the navigation functions
' return Nothing. Navigation only moves the cursor within the list bounds and returns the text at
' the resulting position. Loading a list also asks the main form to rebuild its question combo,
' and Show and Hide toggle the form's question panel.
Imports Lorvonia.TTSessionLibrary

Namespace TTQuestionInfo
Public Module QuestionInfo
    Private m_Index As Integer
    Private m_IndexPolled As Integer ' Index of question whose responses are currently being collected
    Private m_Questions As List(Of TTQuestion)
    Private m_CurrentQuestion As String = Nothing

    Public ReadOnly Property Count As Integer
        Get
            If Not (m_Questions Is Nothing) Then
                Return m_Questions.Count
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property Index As Integer
        Get
            If Not (m_Questions Is Nothing) Then
                ' Exposes the cursor one-based, so an m_Index of 0 reads as question 1.
                Return m_Index + 1
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property CurrentQuestion As String
        Get
            If m_Questions Is Nothing OrElse m_Questions.Count = 0 Then
                Return ""
            Else
                Return m_Questions(m_Index).Text
            End If
        End Get
    End Property

    Public Property CurrentPolledQuestion As Integer
        Get
            If Not (m_Questions Is Nothing) Then
                Return m_IndexPolled
            Else
                Return -1
            End If
        End Get
        Set(value As Integer)
            m_IndexPolled = value
        End Set
    End Property

    Public Function NextQuestion() As String
        If m_Questions Is Nothing Then Return Nothing

        ' Stops at the last question instead of wrapping: with 3 questions and m_Index 2, the
        ' cursor stays at 2.
        If (m_Index + 1) < m_Questions.Count Then
            m_Index = m_Index + 1
        End If

        Return CurrentQuestion
    End Function

    Public Function NextQuestion(index As Integer) As String
        If m_Questions Is Nothing Then Return Nothing

        ' The argument is one-based like Index, so 1 selects position 0. Out-of-range values leave
        ' the cursor unchanged and return the current text.
        index = index - 1
        If (index < m_Questions.Count And index >= 0) Then
            m_Index = index
        End If

        Return CurrentQuestion
    End Function

    Public Function PreviousQuestion() As String
        If m_Questions Is Nothing Then Return Nothing

        If (m_Index - 1) > -1 Then
            m_Index = m_Index - 1
        End If

        Return CurrentQuestion
    End Function

    Public Sub RefreshQuestions(questionList As TTSession)
        If Not questionList Is Nothing Then
            m_Questions = questionList.Questions

            ' A shorter new list could leave the cursor past its end, so it is clamped to the last
            ' item, or to 0 for an empty list. For example, m_Index 5 with 3 questions becomes 2.
            If m_Index >= m_Questions.Count Then
                m_Index = Math.Max(0, m_Questions.Count - 1)
            End If
            AnywhereObject.MainForm.populateQuestionListCombo()
        End If
    End Sub

    Public Sub ResetQuestionInfo(questionList As TTSession)
        ' An empty questionList leaves the question info as it is.
        If Not questionList Is Nothing AndAlso questionList.QuestionCount > 0 Then
            m_Index = 0
            m_CurrentQuestion = questionList.Question(0).Text
            RefreshQuestions(questionList)
        End If
    End Sub

    Public Sub InitializeQuestionInfo(questionList As TTSession)
        If Not questionList Is Nothing Then
            m_Questions = questionList.Questions

            m_Index = 0
            ' Reads Question(0) directly, without the QuestionCount check that ResetQuestionInfo
            ' makes.
            m_CurrentQuestion = questionList.Question(0).Text
            AnywhereObject.MainForm.populateQuestionListCombo()

            If questionList.Question(0).Anonymous Then
                AnywhereObject.MainForm.mnuAnonymousQuestion.Checked = True
            End If
        End If
    End Sub

    Public Sub ShowQuestionInfo()
        AnywhereObject.MainForm.QuestionPanelVisible = True
    End Sub

    Public Sub HideQuestionInfo()
        AnywhereObject.MainForm.QuestionPanelVisible = False
    End Sub

    Public Function IsVisible() As Boolean
        If AnywhereObject.MainForm.pnlQuestionInfo IsNot Nothing Then
            Return AnywhereObject.MainForm.pnlQuestionInfo.Visible
        Else
            Return False
        End If
    End Function
End Module
End Namespace
