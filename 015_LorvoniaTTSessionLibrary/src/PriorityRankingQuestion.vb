' Models a multiple-choice question where each participant ranks several choices, and each rank
' position carries a weight from a ten-entry table. Load walks the children of the
' "priorityranking" element and sends "responseweights" to LoadWeights and everything else to the
' base LoadChild. Save writes the element back out: scoring settings, answers, then the weights
' for the first ResponseLimit rank positions. GetResults adds each ranked choice's weight, scaled
' by the voter's voting weight, into a per-choice bucket, and derives mean, median, variance and
' standard deviation from those weighted points.
Imports System.Xml

Public Class PriorityRankingQuestion
    Inherits MultiChoiceQuestion

    ''' <summary>
    ''' Weight for each rank position, where index 0 is the first-ranked response. Defaults run from
    ''' 10 down to 1. GetResults reads it through the default indexer as Me(iR).
    ''' </summary>
    Private iaWeights() As Integer = {10, 9, 8, 7, 6, 5, 4, 3, 2, 1}

    ''' <summary>
    ''' MaxWeight and MinWeight bound the ResponseWeight setter, which ignores values outside them
    ''' rather than clamping. Being shared and writable, they apply to every instance at once.
    ''' </summary>
    Public Shared MaxWeight As Integer = 10000
    Public Shared MinWeight As Integer = -10000

#Region "Initialization"

    Public Sub New(ByVal oParent As TTSession)
        MyBase.New(oParent)
        ' By default participants rank three choices.
        MyBase.ResponseLimit = 3
    End Sub

#End Region

#Region " Properties "

    Public Overrides Property ResponseLimit() As Integer
        Get
            Return MyBase.ResponseLimit
        End Get
        Set(ByVal Value As Integer)
            ' Values outside 1..10 are ignored without error. This keeps the limit within the ten
            ' entries of iaWeights that SaveWeights reads.
            If Value >= 1 AndAlso Value <= 10 Then MyBase.ResponseLimit = Value
        End Set
    End Property

    Public Overrides ReadOnly Property TPQuestionType As TTQuestionType
        Get
            Return TTQuestionType.PriorityRanking
        End Get
    End Property

    Default Public Property ResponseWeight(ByVal weightIndex As Integer) As Integer
        Get
            ' Positions outside 0..9 read as weight 0, so an eleventh or later ranked response
            ' adds no points in GetResults.
            If weightIndex < 0 OrElse weightIndex > 9 Then Return 0

            Return iaWeights(weightIndex)
        End Get
        Set(ByVal Value As Integer)
            ' An invalid index, or a weight outside MinWeight..MaxWeight, leaves the table
            ' unchanged and raises no error.
            If weightIndex < 0 OrElse weightIndex > 9 Then Exit Property
            If Value > MaxWeight OrElse Value < MinWeight Then Exit Property

            iaWeights(weightIndex) = Value
        End Set
    End Property

#End Region

#Region "Load"

    Protected Overloads Overrides Function LoadChild(ByVal srData As XmlReader) As Boolean
        ' Returns True whichever branch runs.
        Select Case srData.Name
            Case "responseweights"

                LoadWeights(srData)
            Case Else
                MyBase.LoadChild(srData)
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Stores each "weight" child into iaWeights in document order, starting at index 0. Entries
    ''' with no matching element keep their earlier values. The MinWeight/MaxWeight checks are not
    ''' applied here, and CInt throws on non-numeric text.
    ''' </summary>
    Private Sub LoadWeights(ByVal srData As XmlReader)

        Dim sVal As String = CStr(0)
        Dim I As Integer = 0

        ' An empty <responseweights/> has no end element, so the loop below would never find one;
        ' this steps past it instead.
        If srData.IsEmptyElement Then
            srData.Read()   '  Move past this element
            Exit Sub
        End If

        srData.Read()   '  Eat the response elment and get to the next one

        EatWhiteSpace(srData)

        ' Loops until the closing responseweights tag. Unknown children are discarded, so they are
        ' lost on the next Save.
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "responseweights"
            Select Case srData.Name
                Case "weight"
                    sVal = XMLUnEscape(ReadXMLString(srData))
                    iaWeights(I) = CInt(sVal)
                    I += 1
                Case Else
                    Call DestroyUnknownNode(srData)
            End Select
            Call EatWhiteSpace(srData)
        End While
        ' Consumes the end tag so the caller's loop resumes on the next sibling element.
        srData.Read()   '  Eat the response elment and get to the next one
    End Sub

    ''' <summary>
    ''' Expects the reader to be on the priorityranking start tag. The first Read moves inside it,
    ''' each child is dispatched until the matching end tag, and the last Read consumes that tag.
    ''' </summary>
    Public Overrides Sub Load(ByVal srData As XmlReader)
        srData.Read()
        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "priorityranking"
            LoadChild(srData)
            EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub

#End Region

#Region "Save"

    ''' <summary>
    ''' Writes one weight per rank position up to ResponseLimit. With the default limit of 3, only
    ''' 10, 9 and 8 are saved, and on reload the other entries keep their defaults.
    ''' </summary>
    Private Sub SaveWeights(ByRef xWriter As XmlWriter)
        xWriter.WriteStartElement("responseweights")
        For I As Integer = 0 To ResponseLimit - 1
            If I > iaWeights.Length Then
                SimpleNode(xWriter, "weight", CStr(1))    '  Set all the weights equal to 1
            Else
                SimpleNode(xWriter, "weight", CStr(iaWeights(I)))
            End If
        Next
        xWriter.WriteEndElement()            'close out responseweights
    End Sub

    ''' <summary>
    ''' When bQuestionList is True, responses, response history and wager are left out, so only the
    ''' question definition is written.
    ''' </summary>
    Public Overrides Sub Save(ByRef xWriter As XmlWriter, Optional ByVal bQuestionList As Boolean = False)
        xWriter.WriteStartElement("priorityranking")

        SaveChildren(xWriter, bQuestionList)

        If _files.Count > 0 Then Call SaveFiles(xWriter, _files)

        If Standards.Count > 0 Then SaveStandards(xWriter)

        SimpleNode(xWriter, "correctvalue", CStr(_scoringInfo.Correct))
        SimpleNode(xWriter, "incorrectvalue", CStr(_scoringInfo.Incorrect))

        ConditionalNode(xWriter, "correctanswerindicator", UseCorrectAnswerIndicator)

        ConditionalNode(xWriter, "speedscoring", _scoringInfo.SpeedScoring)
        SimpleNode(xWriter, "responselimit", CStr(MyBase.ResponseLimit))

        ConditionalNode(xWriter, "allowduplicates", AllowDuplicates)

        SimpleNode(xWriter, "bulletstyle", CStr(BulletStyle))

        SaveAnswers(xWriter)
        SaveWeights(xWriter)

        If Not bQuestionList Then
            SaveResponses(xWriter)
            Call SaveResponseHistory(xWriter)
            SaveWager(xWriter)
        End If

        SaveMetadata(xWriter)

        xWriter.WriteEndElement()            'close out priorityranking
    End Sub

#End Region

#Region "Summary Results"

    Public Overrides Function GetResults() As TTResults
        Return GetResults(Nothing)
    End Function

    ''' <summary>
    ''' Each element of Resp.Response is a choice label ranked at position iR. That position's
    ''' weight, times the voter's VotingWeight, goes into the chosen choice's bucket. Example: one
    ''' voter with weight 1 answers ("2","1","3") under the default weights, giving bucket 2 = 10,
    ''' bucket 1 = 9, bucket 3 = 8 and 27 total points. The mean is then (2·10 + 1·9 + 3·8) / 27 =
    ''' 53/27 ≈ 1.96.
    ''' </summary>
    Public Overrides Function GetResults(ByVal oList As ICollection(Of TTParticipant)) As TTResults

        ' put this at the beginning of other results calculations to restrict the list
        Dim oResponseSet As List(Of TTResponse) = GetRestrictedResponseSet(oList)

        Dim iTotalPoints As Integer = 0
        Dim iTotalResponders As Integer = 0
        Dim dResponseVariance As Double = 0
        Dim lActualResponses As Long = 0
        Dim bFoundNearestMean As Boolean = False
        Dim bFoundMedian As Boolean = False
        Dim i As Integer = 0
        Dim iResponse As Integer = 0

        ' Eleven slots (0..10), so both zero-based labels 0..9 and one-based labels 1..10 index
        ' directly.
        Dim iaWeightedResponses(10) As Integer
        Dim oResults As New TTResults

        oResults.Title = Text

        For Each Resp As TTResponse In oResponseSet
            iTotalResponders += Resp.VotingWeight
            For iR As Integer = 0 To Resp.Response.Length - 1
                ' Val returns 0 for text that does not start with a number, so such labels are
                ' treated like "0".
                iResponse = CInt(Val(Resp.Response(iR)))
                ' With one-based bullets the tenth choice is labelled "0", so it is moved to
                ' bucket 10.
                If iResponse = 0 AndAlso Me.BulletStyle <> TTBulletStyle.NUMERIC_ZERO Then iResponse = 10

                iaWeightedResponses(iResponse) += Me(iR) * Resp.VotingWeight

                iTotalPoints += Me(iR) * Resp.VotingWeight
                dResponseVariance += (iResponse) * (Me(iR)) * Resp.VotingWeight
            Next 'iR

            If Resp.State = TTValueType.Correct Then oResults.TotalCorrect += Resp.VotingWeight
        Next 'Resp

        ' Ends as the index of the last choice with a nonzero weighted count, or -1 when none has
        ' any.
        _highestResponse = -1

        ' With no weighted points the mean stays 0, as the variance below does.
        If iTotalPoints <> 0 Then oResults.Mean = dResponseVariance / iTotalPoints
        dResponseVariance = 0

        ' need to calc weighted responses in i
        For i = 0 To Valid.Length - 1
            Dim r As TTResult 'result holder

            If Answers IsNot Nothing AndAlso _answers.Count > i Then
                r = New TTResult(_answers(i).Text, GetBullet(i), 0)
            Else
                r = New TTResult(CStr(i), GetBullet(i), 0)
            End If
            If Answers IsNot Nothing AndAlso _answers.Count > i Then r.ValueType = _answers(i).ValueType
            If Me.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then
                iResponse = i
                r.Count = iaWeightedResponses(i)
            ElseIf i = 9 Then
                iResponse = 10
                r.Count = iaWeightedResponses(iResponse)
            Else
                iResponse = (i + 1)
                r.Count = iaWeightedResponses(i + 1)
                'Make sure 10th bullet is counted in calc for mean/init variance
                'For median code is already set to i+1.
            End If

            If r.Count > 0 Then _highestResponse = i
            ' Squared distance from the mean, weighted by the choice's points, so variance is a
            ' point-weighted variance of the rank values.
            dResponseVariance += ((iResponse - oResults.Mean) ^ 2) * r.Count 'NOTE: bullets arrays are 0 based but priority ranking starts with highest rank of 1

            ' Median over cumulative weighted points. When exactly half is reached, that value is
            ' held and averaged with the next choice that passes half. Example: buckets 1 = 10 and
            ' 2 = 10, total 20. After choice 1, 10·2 = 20 gives a provisional median of 1. After
            ' choice 2, 40 > 20 gives (1+2)/2 = 1.5.
            lActualResponses += r.Count
            If Not bFoundMedian Then
                If (lActualResponses * 2) = iTotalPoints AndAlso Not bFoundNearestMean Then
                    oResults.Median = CDbl(iResponse)
                    bFoundNearestMean = True
                ElseIf (lActualResponses * 2) > iTotalPoints Then
                    If bFoundNearestMean Then
                        oResults.Median = (oResults.Median + CDbl(iResponse)) / 2
                    Else
                        oResults.Median = CDbl(iResponse)
                    End If
                    bFoundMedian = True
                End If
            End If
            ' The result key joins the display name and Valid(i).
            oResults.AddResult(r.Name & Valid(i), r)
        Next 'i

        ' With no weighted points, both statistics are set to 0 instead of dividing by zero.
        If iTotalPoints = 0 Then
            oResults.Variance = 0
            oResults.StandardDeviation = 0
        Else
            oResults.Variance = dResponseVariance / iTotalPoints
            oResults.StandardDeviation = Math.Sqrt(dResponseVariance / iTotalPoints)
        End If

        oResults.Participants = GetParticipantListCount(oList)
        oResults.Responders = iTotalResponders
        ' Responses holds total weighted points, not a count of answers, while Responders sums
        ' voting weights.
        oResults.Responses = iTotalPoints

        Return oResults
    End Function

#End Region

End Class
