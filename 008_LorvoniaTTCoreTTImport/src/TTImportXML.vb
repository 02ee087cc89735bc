Imports System.Xml
Imports Lorvonia.TTSessionLibrary

Public Class TTImportXML

#Region "Member Variables"
    Private m_Session As TTSession = Nothing  ' The session to load into
    Private m_ExamViewNode As XmlNode = Nothing  ' The examview node
    Private m_ErrorMessage As String = Nothing  ' Any error messages
#End Region

#Region "Constants"
    Private Const kExamView As String = "examview"
    Private Const kQuestion As String = "question"
    Private Const kType As String = "type"
    Private Const kText As String = "text"
    Private Const kChoices As String = "choices"
    Private Const kAnswer As String = "answer"
    Private Const kQuestionBank As String = "question-bank-names/question-bank"
    Private Const kBankId As String = "bank-id"
    Private Const kDatawise As String = "DATAWISE"
    Private Const kLMSName As String = "lmsname"
    Private Const kTestId As String = "testid"
#End Region

#Region "Public Properties"
    ' Get the error message
    Public ReadOnly Property ErrorMessage As String
        Get
            Return m_ErrorMessage
        End Get
    End Property
#End Region

#Region "Importer Methods"
    ' This version will return the new session
    Public Function LoadQuestionListXML(ByVal oDoc As XmlDocument) As TTSession
        Try
            ' Make sure any error messages or notes start out clear
            m_ErrorMessage = Nothing

            ' Get the exam view node
            If Not GetExamViewNode(oDoc) Then
                Return Nothing
            End If

            ' Create a new session
            m_Session = New TTSession(TTSessionType.QuestionList)

            ' Get the question bank information
            If Not LoadQuestionBank() Then
                Return Nothing
            End If

            ' Load the questions
            If Not LoadQuestions() Then
                Return Nothing
            End If

        Catch ex As Exception
            m_ErrorMessage = My.Resources.Localization.ErrorUnknown
            Return Nothing
        End Try

        ' Return the session
        Return m_Session
    End Function

    ' Get the examview node
    Private Function GetExamViewNode(ByVal oDoc As XmlDocument) As Boolean
        ' Make sure there is something to get
        If IsNothing(oDoc) Then
            m_ErrorMessage = My.Resources.Localization.ErrorUnknown
            Return False
        End If

        ' Get the exam view node
        m_ExamViewNode = oDoc.SelectSingleNode(kExamView)

        ' Guaranteed to only have this node once
        If IsNothing(m_ExamViewNode) Then
            m_ErrorMessage = My.Resources.Localization.ErrorUnknown
            Return False
        End If

        Return True
    End Function

    ' Load the question bank information
    Private Function LoadQuestionBank() As Boolean
        ' Get the question bank data
        Dim oBank As XmlNode = m_ExamViewNode.SelectSingleNode(kQuestionBank)

        ' This should exist
        If IsNothing(oBank) Then
            m_ErrorMessage = My.Resources.Localization.ErrorUnknown
            Return False
        End If

        ' If there is no bank id attribute, then something is odd
        Dim oBankId As XmlAttribute = oBank.Attributes(kBankId)
        If IsNothing(oBankId) Then
            m_ErrorMessage = My.Resources.Localization.ErrorUnknown
            Return False
        End If

        ' Set the general questionbank info
        m_Session.QuestionListSource(kLMSName) = kDatawise
        m_Session.QuestionListSource(kTestId) = "(ID_" & oBankId.Value & ")"

        ' Make the session read-only
        m_Session.IsReadOnly = True

        Return True
    End Function

    ' Load the questions
    Private Function LoadQuestions() As Boolean
        ' Nodes used to parse the data
        Dim oQuestions As XmlNodeList = Nothing  ' Array of questions found
        Dim oQuestion As MultiChoiceQuestion = Nothing  ' The question created
        Dim oQuestionType As XmlAttribute = Nothing  ' The question type
        Dim oQuestionText As XmlNode = Nothing  ' The question text
        Dim oChoices As XmlNode = Nothing  ' The choices
        Dim oAnswer As XmlNode = Nothing  ' The answer
        Dim nCorrectAnswer As Integer = -1  ' The correct answer position

        ' Find all the questions
        oQuestions = m_ExamViewNode.SelectNodes(kQuestion)
        If oQuestions.Count <= 0 Then
            m_ErrorMessage = My.Resources.Localization.ErrorNoQuestions
            Return False
        End If

        ' Loop through the questions found
        For Each oNode As XmlNode In oQuestions

            ' Get the question type
            oQuestionType = oNode.Attributes(kType)
            If IsNothing(oQuestionType) Then
                Continue For
            End If

            ' Process by type of question
            Select Case oQuestionType.Value
                ' Multiple choice
                Case "mc"
                    ' Create the question
                    oQuestion = m_Session.AddQuestion(TTQuestionType.SingleResponse)
                    oQuestion.BulletStyle = TTBulletStyle.ALPHA_UPPER
                    oQuestion.ScoringInfo.Correct = 0
                    oQuestion.ScoringInfo.Incorrect = 0

                    ' Get the question text
                    oQuestionText = oNode.SelectSingleNode(kText)
                    If Not IsNothing(oQuestionText) AndAlso Not String.IsNullOrEmpty(Trim(oQuestionText.InnerText)) Then
                        oQuestion.Text = oQuestionText.InnerText
                    Else
                        oQuestion.Text = oQuestion.EmptyQuestionText
                    End If

                    ' Get the list of choices
                    oChoices = oNode.SelectSingleNode(kChoices)
                    If IsNothing(oChoices) OrElse oChoices.ChildNodes.Count < 1 Then
                        m_ErrorMessage = My.Resources.Localization.ErrorConstructedQuestionFound
                        Return False
                    End If

                    ' Loop through the choices
                    For Each oChoice As XmlNode In oChoices.ChildNodes
                        If Not String.IsNullOrEmpty(Trim(oChoice.InnerText)) Then
                            oQuestion.AddAnswer(oChoice.InnerText)
                        Else
                            oQuestion.AddAnswer(MultiChoiceQuestion.EmptyAnswerText)
                        End If
                    Next

                    ' Get the answer
                    oAnswer = oNode.SelectSingleNode(kAnswer)
                    If Not IsNothing(oAnswer) Then
                        Select Case oAnswer.InnerText
                            Case "A"
                                nCorrectAnswer = 0
                            Case "B"
                                nCorrectAnswer = 1
                            Case "C"
                                nCorrectAnswer = 2
                            Case "D"
                                nCorrectAnswer = 3
                            Case "E"
                                nCorrectAnswer = 4
                            Case "F"
                                nCorrectAnswer = 5
                            Case "G"
                                nCorrectAnswer = 6
                            Case "H"
                                nCorrectAnswer = 7
                            Case "I"
                                nCorrectAnswer = 8
                            Case "J"
                                nCorrectAnswer = 9
                            Case Else
                                nCorrectAnswer = -1
                        End Select

                        If nCorrectAnswer >= 0 AndAlso oQuestion.AnswerCount > nCorrectAnswer Then
                            For Each oAnswerItem In oQuestion.Answers
                                oAnswerItem.ValueType = TTValueType.Incorrect
                            Next
                            oQuestion.Answers(nCorrectAnswer).ValueType = TTValueType.Correct
                        End If
                    End If

                Case Else
                    ' No need to import constructed questions
            End Select
        Next

        ' Make sure at least one question was imported
        If IsNothing(oQuestion) Then
            m_ErrorMessage = My.Resources.Localization.ErrorNoQuestions
            Return False
        End If

        Return True
    End Function

#End Region

End Class
