' The question editor's list of questions (WPF): one QuestionBlade per question of the shown question list or version.
Imports System.Collections.ObjectModel
Imports Lorvonia.TTSessionLibrary

Partial Public Class QuestionListView
    Implements ITTQuestionListForm

    Public Event Expand(ByVal blade As QuestionBlade)
    Public Event ListChanged(ByVal questionBladeList As ObservableCollection(Of QuestionBlade))
    Public Event SelectionChanged(ByVal oBlade As QuestionBlade)
    Public Event DeleteBlade(ByVal blade As QuestionBlade)
    Public Event PasteBlade(ByVal source As QuestionBlade, ByVal destination As QuestionBlade)
    Public Event InsertBlade(ByVal blade As QuestionBlade)

    Public Property IsContentManager As Boolean
    Private _list As ITTQuestionList
    Private ReadOnly _blades As New ObservableCollection(Of QuestionBlade)

    Public Sub New()
        InitializeComponent()
        oQList.ItemsSource = _blades
        AddHandler oQList.SelectionChanged, Sub(s, e) If Current IsNot Nothing Then RaiseEvent SelectionChanged(Current)
        AddHandler oQList.MouseDoubleClick, Sub(s, e) If Current IsNot Nothing Then RaiseEvent Expand(Current)
        AddHandler mnuInsert.Click, Sub(s, e) RaiseEvent InsertBlade(Current)
        AddHandler mnuDuplicate.Click, Sub(s, e) Duplicate()
        AddHandler mnuDelete.Click, Sub(s, e) Delete()
    End Sub

    Private ReadOnly Property Current As QuestionBlade
        Get
            Return TryCast(oQList.SelectedItem, QuestionBlade)
        End Get
    End Property

    Public ReadOnly Property HasCurrent As Boolean
        Get
            Return Current IsNot Nothing
        End Get
    End Property

    ''' <summary>Shows the questions of a question list or version; with bSelectFirst the first one is selected.</summary>
    Public Sub ShowQuestionList(ByVal questionList As ITTQuestionList, ByVal bSelectFirst As Boolean) Implements ITTQuestionListForm.ShowQuestionList
        _list = questionList
        _blades.Clear()
        If questionList IsNot Nothing Then
            Dim i As Integer = 1
            For Each oQuestion As ITTQuestion In questionList.Questions
                _blades.Add(New QuestionBlade(oQuestion) With {.Index = i})
                i += 1
            Next
        End If
        RaiseEvent ListChanged(_blades)
        If bSelectFirst AndAlso _blades.Count > 0 Then _blades(0).Selected = True
    End Sub

    ''' <summary>Adds a question (from the list's template) after the selected one, or at the end, and selects it.</summary>
    Public Sub InsertQuestion()
        If _list Is Nothing Then Return
        Dim iAt As Integer = If(Current Is Nothing, _blades.Count, Current.Index)
        Dim oNew As TTQuestion = _list.BaseSession.AddQuestionFromTemplate()
        If TypeOf _list Is TTVersion Then DirectCast(_list, TTVersion).AddQuestion(oNew)
        _list.MoveQuestion(_list.Questions.Count - 1, iAt)
        ShowQuestionList(_list, False)
        _blades(iAt).Selected = True
        RaiseEvent Expand(_blades(iAt))
    End Sub

    Public Sub Duplicate()
        If Current IsNot Nothing Then RaiseEvent PasteBlade(Current, Current)
    End Sub

    Public Sub Delete()
        If Current IsNot Nothing Then RaiseEvent DeleteBlade(Current)
    End Sub

    ''' <summary>Drops the blade at the index (the question was already taken out of the list) and renumbers the rest.</summary>
    Public Sub RemoveAt(ByVal index As Integer)
        _blades.RemoveAt(index)
        For i As Integer = 0 To _blades.Count - 1
            _blades(i).Index = i + 1
        Next
        RaiseEvent ListChanged(_blades)
    End Sub
End Class
