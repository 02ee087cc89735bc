Imports Lorvonia.TTSessionLibrary
Imports MivoRia
Imports CYVIRO
Imports TTUserControls
''' <summary>
''' Lists every question of the list session and hands the selected ones to the standards control.
''' An icon marks each question that has at least one standard.
''' </summary>
Public Class frmStandards
    Implements iTTPhoenixChild
    Private _qList As ITTQuestionListForm
    Private _questionListSession As ITTQuestionList
    Private _questionList As ITTQuestionList
    Private _imageList As ImageList
#Region "PhoenixChild Members"

    Public Event CloseMe() Implements iTTPhoenixChild.CloseMe
    Public ReadOnly Property HasHelpLink As Boolean Implements CYVIRO.iTTPhoenixChild.HasHelpLink
    Public ReadOnly Property HelpLink As String Implements CYVIRO.iTTPhoenixChild.HelpLink
    Public ReadOnly Property HelpLinkText As String Implements CYVIRO.iTTPhoenixChild.HelpLinkText
    Public Event ShowAltForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements iTTPhoenixChild.ShowAltForm
    Public Event ShowSubForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements iTTPhoenixChild.ShowSubForm
    Public Event StatusChange(ByVal StateType As CYVIRO.iTTPhoenixChild.eTTStateType, ByVal StateText As String) Implements iTTPhoenixChild.StatusChange

#End Region

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Must be called before the form loads, because Load reads the session set here. The handlers
    ''' are added here, so a second call would make each event run twice.
    ''' </summary>
    Public Sub InitializeForm(ByRef qList As ITTQuestionListForm, ByRef questionList As ITTQuestionList)
        _imageList = New ImageList
        Dim img As Image = My.Resources.standard_16
        ' This image is index 0, which every indicator assignment uses. Index -1 clears the icon.
        _imageList.Images.Add("standards", img)
        Me.lstvQuestions.SmallImageList = _imageList
        _imageList.ImageSize = New Size(16, 16)

        AddHandler ucStandards.SaveClicked, AddressOf TTStandard_SaveClicked
        AddHandler ucStandards.StandardAdded, AddressOf TTStandard_StandardAdded
        AddHandler ucStandards.AllStandardsRemoved, AddressOf TTStandard_AllStandardsRemoved
        _qList = qList
        _questionList = questionList
        _questionListSession = questionList.BaseSession
    End Sub

    Private Sub frmStandards_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SuspendLayout()
        'load size and location of window
        g_oSettings.LoadFormLocation(Me)
        ' Without a session the list stays empty and nothing can be selected.
        If _questionListSession IsNot Nothing Then
            Dim nCount As Integer = _questionListSession.Questions.Count()
            Dim strText As String
            Dim lvItem As ListViewItem
            Dim ttQ As TTQuestion
            lstvQuestions.BeginUpdate()

            For i As Integer = 0 To nCount - 1
                ttQ = _questionListSession.Question(i)
                ' Line breaks are flattened so each question fits on one row: "A" CR LF "B" shows
                ' as "A B".
                strText = ttQ.Text.Replace(vbCr, "").Replace(vbLf, " ")
                If strText = "" Then strText = ttQ.EmptyQuestionText
                ' The first column only carries the icon. Rows are numbered from 1, so question 0
                ' shows as "1. ...". Row index equals question index, and the selection handlers
                ' rely on that.
                lvItem = New ListViewItem(New String() {"", (i + 1) & ". " & strText})
                If ttQ.Standards.Count > 0 Then
                    lvItem.ImageIndex = 0
                End If
                lstvQuestions.Items.Add(lvItem)
            Next

            lstvQuestions.EndUpdate()
        End If
        ' Editing stays off until a question is selected.
        ucStandards.ToggleStandardEditing(False)
        ResumeLayout()
    End Sub

    Private Sub lstvQuestions_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstvQuestions.Resize
        ' The question column takes all the width the icon column leaves.
        colQuestions.Width = lstvQuestions.ClientRectangle.Width - colImages.Width
    End Sub

    Private Sub lstvQuestions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstvQuestions.SelectedIndexChanged
        If lstvQuestions.SelectedItems.Count = 0 Then
            ucStandards.QuestionSelected(Nothing)
        ElseIf lstvQuestions.SelectedItems.Count = 1 Then
            ' The row index is used directly as the question index, which holds only while rows
            ' keep their load order.
            ucStandards.QuestionSelected(_questionListSession.Question(lstvQuestions.SelectedItems(0).Index))
        Else
            Dim lstQuestions As New List(Of TTQuestion)
            For i As Integer = 0 To lstvQuestions.SelectedItems.Count - 1
                lstQuestions.Add(_questionListSession.Question(lstvQuestions.SelectedItems(i).Index))
            Next
            If lstQuestions.Count > 0 Then
                ucStandards.MultipleQuestionsSelected(lstQuestions)
            End If
        End If
        ' Editing is allowed whenever at least one question is selected.
        ucStandards.ToggleStandardEditing(Not lstvQuestions.SelectedItems.Count = 0)
    End Sub

    Private Sub TTStandard_SaveClicked()
        'handle display for editing a question from question bank.
        'this should be the only question in the bank
        If _questionList.Questions.Count() > 0 Then
            ' The list is shown again only when it has questions. The form disposes itself before
            ' it raises CloseMe.
            _qList.ShowQuestionList(_questionList, False)
        End If
        Me.Dispose()
        RaiseEvent CloseMe()
    End Sub

    Private Sub TTStandard_StandardAdded()
        'a standard was added to one or more question, so reset the indicators
        lstvQuestions.BeginUpdate()
        For Each idx As Integer In lstvQuestions.SelectedIndices
            ' Selected rows past the session's question count are skipped.
            If _questionListSession.Questions.Count() > idx Then
                lstvQuestions.Items(idx).ImageIndex = 0
            End If
        Next
        lstvQuestions.EndUpdate()
    End Sub

    Private Sub TTStandard_AllStandardsRemoved(ByVal noStandards As ArrayList)
        'all Standards for a question were removed, so reset the indicators
        lstvQuestions.BeginUpdate()
        For Each idx As Integer In lstvQuestions.SelectedIndices
            If _questionListSession.Questions.Count() > idx Then
                Dim q As TTQuestion = _questionListSession.Question(idx)
                ' Only rows whose question GUID is in noStandards lose the icon. Other selected
                ' rows keep theirs.
                If noStandards.Contains(q.GUID) Then
                    lstvQuestions.Items(idx).ImageIndex = -1
                End If
            End If
        Next
        lstvQuestions.EndUpdate()
    End Sub

    ''' <summary>
    ''' Closing never asks to save.
    ''' </summary>
    Public Function RequestClose() As Boolean Implements iTTPhoenixChild.RequestClose
        'No need to prompt to save here.  The only save button we present here saves
        'everything without prompting you via the Save/Don't Save/Cancel dialog options
        Return True
    End Function

    ''' <summary>
    ''' This will be called as the question list file is saved so that objects which represent state of the file can be modified.
    ''' </summary>
    ''' <param name="stateChange"></param>
    ''' <remarks></remarks>
    Public Sub StateChange(ByVal stateChange As CYVIRO.iTTPhoenixChild.eTTStateType) Implements CYVIRO.iTTPhoenixChild.StateChange
        'Question list saved. Shouldn't affect any other windows so don't worry about updating them
    End Sub


    ''' <summary>
    ''' Implements the iTTPhoenixChild.ShowingAgain() method
    ''' we have no reason to perform a refresh or anything 
    ''' upon calling.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowingAgain() Implements CYVIRO.iTTPhoenixChild.ShowingAgain
    End Sub
    ''' <summary>
    ''' Implement the DisplayHelp method and call the DisplayHelp
    ''' method of the frmHelper class with the appropriate type
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DisplayHelp() Implements iTTPhoenixChild.DisplayHelp
        Call frmHelp.DisplayHelp(frmHelp.eHelpType.Standards)
    End Sub
End Class
