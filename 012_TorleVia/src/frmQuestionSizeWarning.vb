' Shows a modal list of questions that are given as ID strings. DisplayDialog builds the form. Its
' constructor removes duplicate IDs, looks each one up in the session and formats the questions it
' finds into _rejectedQuestions. The Load handler later copies those strings into lstQuestions.
Imports Lorvonia.TTSessionLibrary
Public Class frmQuestionSizeWarning

    ''' <summary>
    ''' Entry point.
    ''' </summary>
    Public Shared Sub DisplayDialog(ByVal Session As Lorvonia.TTSessionLibrary.TTSession, ByVal questions As List(Of String))
        Using frmSelf As New frmQuestionSizeWarning(Session, questions)
            frmSelf.ShowDialog()
        End Using
    End Sub

    Private _rejectedQuestions As New List(Of String)

    Private Sub New(ByVal session As TTSession, ByVal questions As List(Of String))
        InitializeComponent()

        Dim question As TTQuestion

        ' Dedupe the list and convert the IDs to friendly names.
        Dim noDupeQuestions As New SortedList(Of String, String)

        For Each questionID As String In questions
            ' The SortedList serves only as a seen-set, so a repeated ID is listed once.
            If Not noDupeQuestions.ContainsKey(questionID) Then

                noDupeQuestions.Add(questionID, questionID)
                ' New Guid throws if the string is not a valid GUID, and IDs with no matching
                ' question are skipped without notice.
                question = session.FindQuestionByID(New Guid(questionID))

                If question IsNot Nothing Then

                    ' Index is zero-based, so the first question displays as number 1.
                    _rejectedQuestions.Add(ControlModule.DisplayString( _
                        My.Resources.Localization.RW_QuestionDescription, _
                            question.Index + 1, question.Text))
                End If
            End If
        Next

    End Sub

    Private Sub frmQuestionSizeWarning_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each questionText As String In _rejectedQuestions
            lstQuestions.Items.Add(questionText)
        Next
    End Sub


    ''' <summary>
    ''' OK button.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
