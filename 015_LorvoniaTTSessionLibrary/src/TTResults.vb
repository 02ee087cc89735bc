' Holds the tallied answers for one question together with summary statistics, and derives
' reshaped copies of them for display. GenerateResultsFor, FromOffset and ShowTopResults each
' build a new instance whose header fields are copied from this one and whose entries go in
' through AddResult, which stamps each entry's Key. Instances are saved and loaded as JSON, while
' LoadOldFormat reads an older delimited text layout into a fresh instance. ResultByName finds
' entries by Key, and Highest and Lowest scan the list once and then keep what they found.
Imports Newtonsoft.Json

Public Class TTResults
    ''' <summary>
    ''' One shared instance is returned by ResultByName for every miss, so any change a caller makes
    ''' to it is seen by all later misses.
    ''' </summary>
    Public Shared EmptyResult As New TTResult(String.Empty, Nothing, 0)

    Public Sub New()
        Me.Title = String.Empty
        Me.Responders = 0
        Me.Participants = 0
        Me.Responses = 0
        Me.IsCaseSensitive = False
        Me.TotalCorrect = 0
        Me.Mean = 0
        Me.Median = 0
        Me.StandardDeviation = 0
        Me.Variance = 0
        Me.PageSize = 0
        Me.Offset = 0
        Me.CorrectValues = String.Empty
        Me._results = New List(Of TTResult)
        ' Nothing here means the Highest and Lowest getters compute and cache their value on first
        ' read.
        Me._highest = Nothing
        Me._lowest = Nothing
    End Sub

    ''' <summary>
    ''' Returns a new instance with exactly one entry per given answer, in the given order, each
    ''' holding the count of the same-named entry here; counts of names not in the list are summed
    ''' into a localized Other entry. For example, answers {"A","B"} over A=3, B=2, C=4, D=1 give
    ''' A=3, B=2 and, with includeothers, Other=5.
    ''' </summary>
    Public Function GenerateResultsFor(answers() As String, includeothers As Boolean) As TTResults
        Dim oNewResults As TTResults
        Dim oNewResult, oOtherResult As TTResult
        Dim resultHash As SortedList(Of String, TTResult)
        Dim sAnswer As String

        oNewResults = New TTResults
        oOtherResult = New TTResult(My.Resources.Localization.Other, Nothing, 0)
        resultHash = New SortedList(Of String, TTResult)

        oNewResults.Participants = Me.Participants
        oNewResults.Responders = Me.Responders
        oNewResults.Responses = Me.Responses
        oNewResults.Title = Me.Title
        oNewResults.TotalCorrect = Me.TotalCorrect
        oNewResults.CorrectValues = Me.CorrectValues
        oNewResults.Mean = Me.Mean
        oNewResults.Median = Me.Median
        oNewResults.StandardDeviation = Me.StandardDeviation
        ' Variance, PageSize and Offset are not carried over and keep their defaults.
        oNewResults.IsCaseSensitive = Me.IsCaseSensitive

        For Each sAnswer In answers
            oNewResult = New TTResult(sAnswer, Nothing, 0)
            ' A repeated answer makes SortedList.Add throw, so the answer list must hold no
            ' duplicates.
            resultHash.Add(sAnswer, oNewResult)
            oNewResults.AddResult(sAnswer, oNewResult)
        Next

        For Each oNewResult In Me._results
            If resultHash.ContainsKey(oNewResult.Name) Then
                ' Name matching is exact and case-sensitive; if several entries share a name, the
                ' last one's count wins.
                resultHash.Item(oNewResult.Name).Count = oNewResult.Count
            Else
                oOtherResult.Count += oNewResult.Count
            End If
        Next

        If includeothers Then
            oNewResults.AddResult(oOtherResult.Name, oOtherResult)
        End If

        Return oNewResults
    End Function

    Public Property Title As String
    Public Property Responders As Integer
    Public Property Participants As Integer
    Public Property Responses As Integer
    Public Property IsCaseSensitive As Boolean

    Public Property TotalCorrect As Integer
    Public Property Mean As Double
    Public Property Median As Double
    Public Property StandardDeviation As Double
    Public Property Variance As Double
    Public Property PageSize As Integer
    Public Property Offset As Integer
    Public Property CorrectValues As String

    ''' <summary>
    ''' Highest, Lowest and the indexer are marked JsonIgnore; the entry list is reached through the
    ''' Results property.
    ''' </summary>
    Public Function Save() As String
        Return JsonConvert.SerializeObject(Me)
    End Function

    Public Shared Function Load(sData As String) As TTResults
        Return JsonConvert.DeserializeObject(Of TTResults)(sData)
    End Function

    ''' <summary>
    ''' Copies only the header fields; Variance, PageSize, Offset and the entries are left for the
    ''' caller to set.
    ''' </summary>
    Private Sub CopyTo(oNewResults As TTResults)
        oNewResults.Participants = Me.Participants
        oNewResults.Responders = Me.Responders
        oNewResults.Responses = Me.Responses
        oNewResults.Title = Me.Title
        oNewResults.TotalCorrect = Me.TotalCorrect
        oNewResults.CorrectValues = Me.CorrectValues
        oNewResults.Mean = Me.Mean
        oNewResults.Median = Me.Median
        oNewResults.StandardDeviation = Me.StandardDeviation
        oNewResults.IsCaseSensitive = Me.IsCaseSensitive
    End Sub

    ''' <summary>
    ''' When all entries fit within maximumResults, this same instance is returned unchanged, not a
    ''' copy. Otherwise the result is one page: 25 entries with a page size of 10 and an offset of
    ''' 20 yield entries 20 to 24, so five items. The page entries are the same objects as here, and
    ''' AddResult rewrites their Key to their Name.
    ''' </summary>
    Public Function FromOffset(newOffset As Integer, maximumResults As Integer) As TTResults
        Dim oNewResults As TTResults
        Dim newResults As List(Of TTResult)

        oNewResults = Nothing

        If Me.Results.Count <= maximumResults Then
            oNewResults = Me
        Else
            oNewResults = New TTResults
            newResults = New List(Of TTResult)

            Me.CopyTo(oNewResults)

            If Me._results.Count > 0 Then
                ' Presets the page's Highest to the first entry of the full list, so it reflects
                ' that list's order rather than only the page.
                oNewResults._highest = Me._results(0)
            Else
                oNewResults._highest = Nothing
            End If

            oNewResults.PageSize = maximumResults
            oNewResults.Offset = newOffset

            For i = 0 To maximumResults - 1
                If Me._results.Count > i + newOffset Then
                    oNewResults.AddResult(Me._results(i + newOffset).Name, Me._results(i + newOffset))
                End If
            Next
        End If

        Return oNewResults
    End Function

    ''' <summary>
    ''' Works on copies holding only Name, Count and ValueType, so sorting and folding leave this
    ''' instance untouched. After a sort by descending count, at least maximumResults entries are
    ''' cut to that many, or, with includeOthers, to one fewer plus an Other entry. For example,
    ''' counts 9,7,5,3,2,1 with a limit of 4 give 9,7,5 and Other=6. With exactly maximumResults
    ''' entries and includeOthers, the last one is still folded into Other.
    ''' </summary>
    Public Function ShowTopResults(maximumResults As Integer, includeOthers As Boolean) As TTResults
        Dim newResults As List(Of TTResult)
        Dim oResult As TTResult
        Dim others As Double
        Dim oNewResults As TTResults

        oNewResults = New TTResults
        newResults = New List(Of TTResult)
        Me.CopyTo(oNewResults)

        For Each oResult In Me._results
            newResults.Add(New TTResult(oResult.Name, Nothing, 0))
            newResults(newResults.Count - 1).Count = oResult.Count
            newResults(newResults.Count - 1).ValueType = oResult.ValueType
        Next

        newResults.Sort(New CountSorter)

        If newResults.Count >= maximumResults Then
            If Not includeOthers Then
                While newResults.Count > maximumResults
                    newResults.RemoveAt(maximumResults)
                End While
            Else
                others = 0
                ' Each pass removes the item at the cut point, so the later items slide down into
                ' it until only maximumResults minus one remain.
                While newResults.Count > maximumResults - 1
                    others += newResults(maximumResults - 1).Count
                    newResults.RemoveAt(maximumResults - 1)
                End While

                oResult = New TTResult(My.Resources.Localization.Other, Nothing, 0)
                oResult.Count = others
                newResults.Add(oResult)
            End If
        End If

        oNewResults._results.Clear()
        For Each oResult In newResults
            oNewResults.AddResult(oResult.Name, oResult)
        Next

        Return oNewResults
    End Function

    ''' <summary>
    ''' Always returns a TTResults, though typed as Object.
    ''' </summary>
    Public Shared Function LoadOldFormat(data As String) As Object
        Dim oNewSession As New TTResults()

        oNewSession.InternalLoadOldFormat(data)

        Return oNewSession
    End Function

    Private Sub InternalLoadOldFormat(sData As String)
        Dim sLines() As String
        Dim sValues() As String
        Dim oNewResult As TTResult
        Dim sAnswer As String

        ' Splits on real CR/LF first and falls back to the literal "[;crlf;]" token only when no
        ' CR/LF occurs; input with neither stays at the defaults.
        sLines = Split(sData, vbCrLf)

        If sLines.Length = 1 Then
            sLines = Split(sData, "[;crlf;]")
        End If

        If sLines.Length > 1 Then
            Me.Title = sLines(0)

            ' Line two holds responders, participants, responses, the case flag, the total correct
            ' and the correct values, separated by "[;]"; the string fields are converted
            ' implicitly.
            sValues = Split(sLines(1), "[;]")
            Me.Responders = sValues(0)
            Me.Participants = sValues(1)
            Me.Responses = sValues(2)
            Me.IsCaseSensitive = sValues(3)
            ' The total is parsed as a Double first, so a fractional value is accepted and rounded
            ' by CInt.
            Me.TotalCorrect = CInt(CDbl(sValues(4)))
            Me.CorrectValues = sValues(5)

            ' Line three holds mean, median, standard deviation and variance in that order.
            sValues = Split(sLines(2), "[;]")
            Me.Mean = sValues(0)
            Me.Median = sValues(1)
            Me.StandardDeviation = sValues(2)
            Me.Variance = sValues(3)

            For i = 3 To sLines.Length - 1
                sValues = Split(sLines(i), "[;]")
                ' Only lines with exactly five fields become entries: count, value type, key, name
                ' and secondary name. Anything else, such as a trailing empty line, is skipped.
                If sValues.Length = 5 Then
                    oNewResult = New TTResult(sValues(3), Nothing, 0)
                    oNewResult.SecondaryName = sValues(4)
                    oNewResult.Count = sValues(0)
                    oNewResult.ValueType = CType(sValues(1), TTValueType)
                    sAnswer = sValues(2)

                    Me.AddResult(sAnswer, oNewResult)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns names in list order, parallel to GetCounts; an empty list gives a zero-length array,
    ''' since the upper bound is -1.
    ''' </summary>
    Public Function GetAnswers() As String()
        Dim data(Me._results.Count - 1) As String
        For i = 0 To Me._results.Count - 1
            data(i) = Me._results.Item(i).Name
        Next
        Return data
    End Function

    Public Function GetCounts() As Double()
        Dim data(Me._results.Count - 1) As Double
        For i = 0 To Me._results.Count - 1
            data(i) = Me._results.Item(i).Count
        Next
        Return data
    End Function

    <JsonIgnore>
    Default Public ReadOnly Property Result(index As Integer) As TTResult
        Get
            Return Me._results.Item(index)
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, so callers' changes affect this instance directly.
    ''' </summary>
    Public ReadOnly Property Results As List(Of TTResult)
        Get
            Return Me._results
        End Get
    End Property

    ''' <summary>
    ''' In case-insensitive mode only the query is uppercased, so it matches only Keys that were
    ''' stored in uppercase. The scan is linear, the first match wins, and a miss returns
    ''' EmptyResult, never Nothing.
    ''' </summary>
    Public Function ResultByName(sAnswer As String) As TTResult
        Dim i As Integer = 0

        If Me.IsCaseSensitive = False Then
            sAnswer = UCase(sAnswer)
        End If

        For i = 0 To Me._results.Count - 1
            If Me._results.Item(i).Key = sAnswer Then
                Return Me._results.Item(i)
            End If
        Next

        Return EmptyResult
    End Function

    ''' <summary>
    ''' Sets Key on the passed object itself, so an entry shared with another instance gets its Key
    ''' changed there too.
    ''' </summary>
    Friend Sub AddResult(sKey As String, oResult As TTResult)
        oResult.Key = sKey
        Me._results.Add(oResult)
    End Sub

    Friend Sub InsertResult(sKey As String, oResult As TTResult, position As Integer)
        oResult.Key = sKey
        Me._results.Insert(position, oResult)
    End Sub

    Friend _results As List(Of TTResult)

    Private _highest As TTResult
    ''' <summary>
    ''' Finds the entry with the largest count; ties keep the earliest one in list order. The cached
    ''' result is not cleared by AddResult, InsertResult or the sorts, and an empty list returns
    ''' Nothing.
    ''' </summary>
    <JsonIgnore>
    Public ReadOnly Property Highest As TTResult
        Get
            If Me._highest IsNot Nothing Then
                Return Me._highest
            End If

            For Each result As TTResult In Me._results
                If Me._highest Is Nothing Then
                    Me._highest = result
                ElseIf Me._highest.Count < result.Count Then
                    Me._highest = result
                End If
            Next

            Return Me._highest
        End Get
    End Property

    Private _lowest As TTResult
    ''' <summary>
    ''' Finds the entry with the smallest count, keeping the earliest on ties, and caches it the
    ''' same way as Highest.
    ''' </summary>
    <JsonIgnore>
    Public ReadOnly Property Lowest As TTResult
        Get
            If Me._lowest IsNot Nothing Then
                Return Me._lowest
            End If

            For Each result As TTResult In Me._results
                If Me._lowest Is Nothing Then
                    Me._lowest = result
                ElseIf Me._lowest.Count > result.Count Then
                    Me._lowest = result
                End If
            Next

            Return Me._lowest
        End Get
    End Property

    Public Sub SortByCount()
        _results.Sort(New CountSorter)
    End Sub

    Public Sub SortByName()
        _results.Sort(New NameSorter)
    End Sub

    ''' <summary>
    ''' Orders by descending count and breaks ties by ascending culture-aware name comparison, so
    ''' equal counts list alphabetically.
    ''' </summary>
    Private Class CountSorter
        Implements IComparer(Of TTResult)

        Public Function Compare(x As TTResult, y As TTResult) As Integer Implements IComparer(Of TTResult).Compare
            If CType(x, TTResult).Count > CType(y, TTResult).Count Then
                Return -1
            ElseIf CType(x, TTResult).Count = CType(y, TTResult).Count Then
                Return String.Compare(CType(x, TTResult).Name, CType(y, TTResult).Name)
            Else
                Return 1
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders by ascending name using culture-aware String.Compare.
    ''' </summary>
    Private Class NameSorter
        Implements IComparer(Of TTResult)

        Public Function Compare(x As TTResult, y As TTResult) As Integer Implements IComparer(Of TTResult).Compare
            Return String.Compare(CType(x, TTResult).Name, CType(y, TTResult).Name)
        End Function
    End Class
End Class
