''' <summary>
''' Shows a results list six entries at a time and keeps the current start offset in the slide tag
''' "TPResultsIndex", so the position is saved with the presentation. ShowPage, ShowNextResults and
''' ShowPreviousResults work out a new offset, wrapping at either end, and then call ShowResults.
''' ShowResults sorts the results by count and hands the base class a six-entry slice starting at
''' that offset. It also stores the full list in _results. PageCount and the next and previous
''' methods read _results, so ShowResults must have run first.
''' </summary>
Public MustInherit Class PagedResultsSlide
    Inherits TPPollingSlide

    Private Shared PageSize As Integer = 6

    Protected Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property PageCount() As Integer
        Get
            ' Rounds the division up, so a partial last page still counts. For example, 13 results
            ' give (13 + 5) \ 6 = 3 pages.
            Return (_results.Results.Count + PageSize - 1) \ PageSize
        End Get
    End Property

    Public ReadOnly Property PageIndex() As Integer
        Get
            ' The page number counts from one. An offset of 12 gives 12 \ 6 + 1 = 3.
            Return Me.ResultsIndex \ PageSize + 1
        End Get
    End Property

    Public Sub ShowPage(page As Integer)
        Dim results As Lorvonia.TTSessionLibrary.TTResults = _results
        Dim offset As Integer = page * PageSize
        If results Is Nothing Then
            ResultsIndex = 0
            Return
        ElseIf offset >= results.Results.Count Then
            ResultsIndex = 0
        ElseIf offset < 0 Then
            ' Going before the first page wraps to the start of the last page. With 13 results
            ' that is ((13 - 1) \ 6) * 6 = 12.
            ResultsIndex = ((results.Results.Count - 1) \ PageSize) * PageSize
        Else
            ResultsIndex = offset
        End If
        Call ShowResults(results)
    End Sub

    Public Sub ShowNextResults()
        With _results
            Dim index As Integer = Me.ResultsIndex
            ResultsIndex += PageSize
            If ResultsIndex >= .Results.Count Then
                ResultsIndex = 0
            End If
            Call ShowResults(_results)
        End With
    End Sub

    Public Sub ShowPreviousResults()
        With _results
            Dim index As Integer = Me.ResultsIndex
            index -= PageSize
            If index < 0 Then
                index = ((.Results.Count - 1) \ PageSize) * PageSize
            End If
            ResultsIndex = index
            Call ShowResults(_results)
        End With
    End Sub

    Public Property ResultsIndex() As Integer
        Get
            ' The "0" prefix makes an empty tag read as 0, and "12" becomes "012", which is 12.
            Return CInt("0" + _slide.Tags("TPResultsIndex"))
        End Get
        Set(value As Integer)
            _slide.Tags.Add("TPResultsIndex", value)
        End Set
    End Property

    Overrides Sub ClearResults()
        MyBase.ClearResults()
        ' An empty tag makes the ResultsIndex getter return 0 again.
        _slide.Tags.Add("TPResultsIndex", "")
    End Sub

    Overrides Sub SaveResults(results As Lorvonia.TTSessionLibrary.TTResults)
        results.SortByCount()
        MyBase.SaveResults(results)
    End Sub

    Overrides Sub ShowResults(oResults As Lorvonia.TTSessionLibrary.TTResults, Optional isLivePolling As Boolean = False)
        If oResults Is Nothing Then
            MyBase.ShowResults(Nothing, isLivePolling)
            Return
        End If

        oResults.SortByCount()

        With oResults
            MyBase.ShowResults(.FromOffset(Me.ResultsIndex, 6), isLivePolling)
            _results = oResults
        End With
    End Sub

    Overrides Sub ShowRawResults(results As Lorvonia.TTSessionLibrary.TTResults)
        If results Is Nothing Then Return

        Me.ShowResults(results)
    End Sub

End Class
