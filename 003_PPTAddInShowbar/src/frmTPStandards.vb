Imports Lorvonia.TTSessionLibrary
Imports CYVIRO

Public Class frmTPStandards

    Dim oImageList As ImageList
    Dim mQuestionList As TTSession

    Public Sub New()
        InitializeComponent()

        'Format the Image list for the question list
        oImageList = New ImageList
        Dim oImage As Image
        oImage = My.Resources.StandardsOnly
        ' This is the only image, at index 0, which every ImageIndex = 0 in this class refers to.
        oImageList.Images.Add("standards", oImage)
        lstvQuestions.SmallImageList = oImageList
        oImageList.ImageSize = New Size(16, 16)

        'Adding Handlers to the standards UserControl to listen for when save button has been clicked
        'and in order to update the standards list or to update the list icons to show that a question
        'does not have any standards alligned to it
        AddHandler ucStandards.SaveClicked, AddressOf TTStandard_SaveClicked
        AddHandler ucStandards.StandardAdded, AddressOf TTStandard_StandardAdded
        AddHandler ucStandards.AllStandardsRemoved, AddressOf TTStandard_AllStandardsRemoved

    End Sub

    ''' <summary>
    ''' Load reads the session once, so this must be called before the form is shown.
    ''' </summary>
    Public Sub InitializeForm(ByRef oSession As TTSession)
        mQuestionList = oSession
    End Sub

    Private Sub frmTPStandards_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Me.TopMost = False
    End Sub

    Private Sub frmTPStandards_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Raising the close event to decide weather to save any changes made
        ucStandards.Close()
    End Sub

    Private Sub frmStandards_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sQuestion As String
        Dim lProgress As Integer = 0

        'Starting Progress Bar
        Dim oProgressForm As frmProgress = frmProgress.GetForm()
        lProgress = oProgressForm.StartProgress(My.Resources.Localization.LoadingStandards, True, False, False)

        'Populating question list from current session
        If Not mQuestionList Is Nothing Then

            'Add the Question List to the list of questions along with the all questions option at the top of the list.
            lstvQuestions.BeginUpdate()
            ' Row 0 takes the session name, or the localized list label when the name is empty.
            Dim lvListQuestion As New ListViewItem(New String() {"", CType(IIf(mQuestionList.Name.Length = 0, My.Resources.Localization.QuestionList, mQuestionList.Name), String)})
            lstvQuestions.Items.Add(lvListQuestion)

            'Adding the rest of the questions
            For i As Integer = 0 To mQuestionList.QuestionCount - 1
                Dim oQuestion = mQuestionList.Question(i)
                ' CR is dropped and LF becomes a space, so "Line1" CR LF "Line2" shows as "Line1
                ' Line2".
                sQuestion = oQuestion.Text.Replace(vbCr, "").Replace(vbLf, " ")
                If sQuestion = "" Then
                    sQuestion = oQuestion.EmptyQuestionText
                End If
                Dim lvQuestion As New ListViewItem(New String() {"", i + 1 & ". " & sQuestion})

                'Loading the standards icon for questions that have standards already aligned to them
                If oQuestion.Standards.Count > 0 Then lvQuestion.ImageIndex = 0
                lstvQuestions.Items.Add(lvQuestion)
            Next
            lstvQuestions.EndUpdate()

        End If

        oProgressForm.StopProgress(lProgress)
    End Sub

    Private Sub lstvQuestions_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstvQuestions.Resize
        ' The text column fills what the 20 pixel icon column leaves. A client width of 216 gives
        ' 196.
        colQuestions.Width = lstvQuestions.ClientRectangle.Width - colImages.Width
    End Sub

    Private Sub lstvQuestions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstvQuestions.SelectedIndexChanged
        'Passing the selected question object to the standards user control
        If lstvQuestions.SelectedItems.Count = 0 Then
            ' Clearing the selection passes Nothing so the control shows no question.
            ucStandards.QuestionSelected(Nothing)

        ElseIf lstvQuestions.SelectedItems.Count = 1 Then
            If lstvQuestions.SelectedItems(0).Index = 0 Then
                'Creating list of all questions in the list
                Dim lstQuestions As New List(Of TTQuestion)
                For i = 0 To mQuestionList.QuestionCount - 1
                    lstQuestions.Add(mQuestionList.Question(i))
                Next

                'Passing the list of all question objects to the standards user control
                If lstQuestions.Count > 0 Then
                    ucStandards.MultipleQuestionsSelected(lstQuestions)
                End If
            Else
                ' Row 0 is the all-questions entry, so list row n holds question n - 1.
                ucStandards.QuestionSelected(mQuestionList.Question(lstvQuestions.SelectedItems(0).Index - 1))
            End If
        Else
            'Creating list of selected questions in the list
            Dim lstQuestions As New List(Of TTQuestion)

            ' Row 0 cannot be combined with other rows. When it is selected, all questions are the
            ' target and the selection is reduced to row 0 alone.
            If lstvQuestions.SelectedIndices.Contains(0) Then
                For i = 0 To mQuestionList.QuestionCount - 1
                    lstQuestions.Add(mQuestionList.Question(i))
                Next
                lstvQuestions.BeginUpdate()
                lstvQuestions.SelectedIndices.Clear()
                lstvQuestions.SelectedIndices.Add(0)
                lstvQuestions.EndUpdate()
            Else
                For i = 0 To lstvQuestions.SelectedItems.Count - 1
                    ' Same offset as a single selection. Selected rows 2 and 4 map to questions 1
                    ' and 3.
                    lstQuestions.Add(mQuestionList.Question(lstvQuestions.SelectedItems(i).Index - 1))
                Next
            End If

            'Passing the list of selected question objects to the standards user control
            If lstQuestions.Count > 0 Then
                ucStandards.MultipleQuestionsSelected(lstQuestions)
            End If
        End If
    End Sub

    Private Sub TTStandard_SaveClicked()
        Me.Close()
    End Sub

    Private Sub TTStandard_StandardAdded()
        lstvQuestions.BeginUpdate()
        For Each i As Integer In lstvQuestions.SelectedIndices
            ' Only rows 1 to QuestionCount map to a question. Row i gets the icon for question i -
            ' 1.
            If i > 0 And mQuestionList.QuestionCount >= i Then
                lstvQuestions.Items(i).ImageIndex = 0
            ElseIf i = 0 Then
                ' Row 0 stands for every question, so every question row gets the icon, shifted by
                ' one.
                For p = 0 To mQuestionList.QuestionCount - 1
                    lstvQuestions.Items(p + 1).ImageIndex = 0
                Next
            End If
        Next
        lstvQuestions.EndUpdate()
    End Sub

    ''' <summary>
    ''' NoStandards holds the GUIDs of questions left without standards. Only those rows lose their
    ''' icon, and ImageIndex -1 shows none.
    ''' </summary>
    Private Sub TTStandard_AllStandardsRemoved(ByVal NoStandards As ArrayList)
        lstvQuestions.BeginUpdate()
        For Each i As Integer In lstvQuestions.SelectedIndices
            If i > 0 And mQuestionList.QuestionCount >= i Then
                Dim oQuestion = mQuestionList.Question(i - 1)
                If NoStandards.Contains(oQuestion.GUID) Then
                    lstvQuestions.Items(i).ImageIndex = -1
                End If
            ElseIf i = 0 Then
                For p = 0 To mQuestionList.QuestionCount - 1
                    Dim oQuestion = mQuestionList.Question(p)
                    If NoStandards.Contains(oQuestion.GUID) Then
                        lstvQuestions.Items(p + 1).ImageIndex = -1
                    End If
                Next
            End If
        Next
        lstvQuestions.EndUpdate()
    End Sub

End Class
