''' <summary>
''' A question whose answer is a number: it keeps an acceptable value and a minimum/maximum range,
''' records one response per device, scores responses against that value or range, reads and writes
''' itself as XML, and builds weighted result statistics. NumericValueType decides which of the
''' acceptable value and the range count in scoring, saving and result display; Load and SetAnswers
''' set it from which values are supplied. AddResponse fills _responses, InternalScore sets each
''' response's State and points, and GetResults reads those states and values into a histogram with
''' mean, median and variance.
''' </summary>
Public Class NumericResponseQuestion
    Inherits TTQuestion

    Public Sub New(ByVal oParent As TTSession)
        MyBase.New(oParent)
    End Sub
    Private _acceptableValue As Double = 0

    ''' <summary>
    ''' The three setters keep MinimumValue &lt;= AcceptableValue &lt;= MaximumValue by moving the
    ''' other bounds. Load and SetAnswers sometimes write the backing fields directly, which skips
    ''' this adjustment.
    ''' </summary>
    Public Property AcceptableValue() As Double
        Get
            Return _acceptableValue
        End Get
        Set(ByVal value As Double)
            ' Setting a value outside the range widens the range to include it; it never clamps
            ' the new value.
            _acceptableValue = value
            If (_acceptableValue > _maximumValue) Then
                _maximumValue = _acceptableValue
            End If
            If (_acceptableValue < _minimumValue) Then
                _minimumValue = _acceptableValue
            End If
        End Set
    End Property

    Private _minimumValue As Double = 0

    Public Property MinimumValue() As Double
        Get
            Return _minimumValue
        End Get
        Set(ByVal value As Double)
            ' Raising the minimum drags the maximum and the acceptable value up with it. With
            ' max=0 and acceptable=0, MinimumValue=10 makes both 10.
            _minimumValue = value
            If (_minimumValue > _maximumValue) Then
                _maximumValue = _minimumValue
            End If
            If (_minimumValue > _acceptableValue) Then
                _acceptableValue = _minimumValue
            End If
        End Set
    End Property

    Private _maximumValue As Double = 0

    Public Property MaximumValue() As Double
        Get
            Return _maximumValue
        End Get
        Set(ByVal value As Double)
            ' Lowering the maximum drags the minimum and the acceptable value down with it, so the
            ' range never inverts.
            _maximumValue = value
            If (_maximumValue < _minimumValue) Then
                _minimumValue = _maximumValue
            End If
            If (_maximumValue < _acceptableValue) Then
                _acceptableValue = _maximumValue
            End If
        End Set
    End Property

    ''' <summary>
    ''' Says which stored values take part in scoring, saving and display. None means neither the
    ''' acceptable value nor the range is used.
    ''' </summary>
    Private _numericValueType As NumericResponseValueType = NumericResponseValueType.None

    Public Property NumericValueType() As NumericResponseValueType
        Get
            Return _numericValueType
        End Get
        Set(value As NumericResponseValueType)
            _numericValueType = value
        End Set
    End Property

    ''' <summary>
    ''' Non-zero only when a match earns the Correct value. It then returns the larger of Correct
    ''' and Incorrect, floored at 0. For example, Correct=-1 and Incorrect=-2 gives 0.
    ''' </summary>
    Public Overrides ReadOnly Property MaxPoints() As Double
        Get
            Select Case ScoringInfo.KeywordValueType
                Case TTValueType.Correct
                    If (_scoringInfo.Correct > ScoringInfo.Incorrect) Then
                        Return IIf(_scoringInfo.Correct > 0, _scoringInfo.Correct, 0)
                    Else
                        Return IIf(_scoringInfo.Incorrect > 0, _scoringInfo.Incorrect, 0)
                    End If
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public Overrides ReadOnly Property IsGraded As Boolean
        Get
            ' Any keyword value type other than NoValue counts as graded.
            Return (ScoringInfo.KeywordValueType <> TTValueType.NoValue)
        End Get
    End Property


    Public Overrides ReadOnly Property TPQuestionType() As TTQuestionType
        Get
            Return TTQuestionType.Numeric
        End Get
    End Property

    Public Overrides ReadOnly Property BaseQuestionType() As TTQuestionType
        Get
            Return TTQuestionType.Numeric
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored response, or Nothing when the answer is dropped or rejected as invalid. A
    ''' rejected answer may still have been written to the response history.
    ''' </summary>
    Public Overrides Function AddResponse(ByVal deviceID As String, ByVal response As String, ByVal timeStamp As Date) As TTResponse
        Me.Asked = True

        ' LTrim any leading zeros from the deviceID.
        deviceID = PublicMethods.LTrimZeros(deviceID)

        ' A device that already answered updates its one existing TTResponse instead of adding a
        ' second one.
        If (_responses.ContainsKey(deviceID)) Then
            'Handle change of answer
            If (FirstResponseOnly) Then
                'Drop this response: it is not recorded in the response history and
                'doesn't change the existing response.
                AddResponse = Nothing
            Else
                ' The history entry is written before validation, so even an answer rejected below
                ' stays in the history.
                AddResponseEntry(deviceID, response, timeStamp)
                ' An empty re-answer is logged but leaves the previous answer in place and returns
                ' it.
                If (response <> String.Empty) Then
                    Dim oNewResponse As TTResponse = _responses.Item(deviceID)
                    Dim oldAnswer As String = oNewResponse.Response
                    oNewResponse.Response = response
                    ' The new text is assigned first because Invalid is judged from the stored
                    ' Response. If it is rejected, the old text is put back.
                    If (oNewResponse.Invalid AndAlso Not Parent.AllowInvalidResponses) Then
                        oNewResponse.Response = oldAnswer
                        AddResponse = Nothing
                    Else
                        oNewResponse.Time = timeStamp
                        AddResponse = oNewResponse
                    End If
                Else
                    AddResponse = _responses.Item(deviceID)
                End If
            End If
        Else
            ' A first answer that is empty or Nothing is neither logged nor stored.
            If (Not String.IsNullOrEmpty(response)) Then
                ' Handle new answer
                AddResponseEntry(deviceID, response, timeStamp)
                If (Not Parent._responders.ContainsKey(deviceID)) Then
                    AddResponder(deviceID)
                End If

                Dim oNewResponse As TTResponse = GetNewResponseObject
                oNewResponse.Responder = AddResponder(deviceID)
                oNewResponse.Question = Me
                oNewResponse.Response = response
                ' An invalid first answer is not linked to the responder or to this question, so
                ' it is not stored and is not scored by this question.
                If (oNewResponse.Invalid AndAlso Not Parent.AllowInvalidResponses) Then
                    AddResponse = Nothing
                Else
                    ' The response is indexed both by this question's key on the responder and by
                    ' device ID here. These two indexes must stay in step.
                    oNewResponse.Responder._responses.Add(Me.Key, oNewResponse)
                    oNewResponse.Time = timeStamp
                    _responses.Add(deviceID, oNewResponse)
                    AddResponse = oNewResponse
                End If
            Else
                AddResponse = Nothing
            End If
        End If

    End Function

    Protected Overrides Function GetNewResponseObject() As TTResponse
        Return New NumericResponse
    End Function


    ''' <summary>
    ''' Reads child elements until an end element and infers NumericValueType from the value
    ''' elements present. The type is not reset first, so its earlier value affects the result.
    ''' </summary>
    Public Overrides Sub Load(ByVal srData As Xml.XmlReader)
        srData.Read()
        While srData.NodeType <> Xml.XmlNodeType.EndElement AndAlso srData.Name <> "multichoice"
            Select Case srData.Name
                Case "numericvaluetype"
                    ' The "numericvaluetype" element holds the keyword value type, matching what
                    ' Save writes under that name. It is not NumericValueType.
                    Me.ScoringInfo.KeywordValueType = ReadXMLInteger(srData)

                Case "acceptablevalue"
                    _acceptableValue = ReadXMLDouble(srData)
                    ' The order of elements does not matter. Acceptable plus min or max gives
                    ' CorrectAndRange either way. Acceptable alone gives CorrectOnly, and min/max
                    ' alone gives RangeOnly.
                    If (NumericValueType = NumericResponseValueType.None) Then
                        NumericValueType = NumericResponseValueType.CorrectOnly
                    Else
                        NumericValueType = NumericResponseValueType.CorrectAndRange
                    End If

                Case "minvalue"
                    ' Fields are set directly, so loaded values keep exactly what the XML says,
                    ' with no range adjustment.
                    _minimumValue = ReadXMLDouble(srData)
                    If (NumericValueType = NumericResponseValueType.None OrElse NumericValueType = NumericResponseValueType.RangeOnly) Then
                        NumericValueType = NumericResponseValueType.RangeOnly
                    Else
                        NumericValueType = NumericResponseValueType.CorrectAndRange
                    End If

                Case "maxvalue"
                    _maximumValue = ReadXMLDouble(srData)
                    If (NumericValueType = NumericResponseValueType.None OrElse NumericValueType = NumericResponseValueType.RangeOnly) Then
                        NumericValueType = NumericResponseValueType.RangeOnly
                    Else
                        NumericValueType = NumericResponseValueType.CorrectAndRange
                    End If

                Case Else
                    LoadChild(srData)
            End Select
            EatWhiteSpace(srData)
        End While

        ' Consumes the closing element so the reader is left after this question.
        srData.Read()

    End Sub

    ''' <summary>
    ''' With bQuestionList True, the responses, response history and wager are left out, so only the
    ''' question definition is written.
    ''' </summary>
    Public Overrides Sub Save(ByRef xWriter As Xml.XmlWriter, Optional ByVal bQuestionList As Boolean = False)
        xWriter.WriteStartElement("numeric")

        SaveChildren(xWriter, bQuestionList)

        If (_files.Count > 0) Then SaveFiles(xWriter, _files)
        If (Standards.Count > 0) Then SaveStandards(xWriter)

        SimpleNode(xWriter, "correctvalue", CStr(_scoringInfo.Correct))
        SimpleNode(xWriter, "incorrectvalue", CStr(_scoringInfo.Incorrect))
        ConditionalNode(xWriter, "correctanswerindicator", UseCorrectAnswerIndicator)
        ConditionalNode(xWriter, "speedscoring", _scoringInfo.SpeedScoring)

        ' Writes only the values the type uses, in an order Load maps back to the same type. None
        ' writes neither the acceptable value nor the range.
        Select Case NumericValueType
            Case NumericResponseValueType.CorrectAndRange
                SimpleNode(xWriter, "acceptablevalue", CStr(_acceptableValue))
                SimpleNode(xWriter, "minvalue", CStr(_minimumValue))
                SimpleNode(xWriter, "maxvalue", CStr(_maximumValue))
            Case NumericResponseValueType.CorrectOnly
                SimpleNode(xWriter, "acceptablevalue", CStr(_acceptableValue))
            Case NumericResponseValueType.RangeOnly
                SimpleNode(xWriter, "minvalue", CStr(_minimumValue))
                SimpleNode(xWriter, "maxvalue", CStr(_maximumValue))
            Case Else
        End Select
        SimpleNode(xWriter, "numericvaluetype", CStr(_scoringInfo.KeywordValueType))

        If (Not bQuestionList) Then
            SaveResponses(xWriter)
            SaveResponseHistory(xWriter)

            SaveWager(xWriter)
        End If

        SaveMetadata(xWriter)

        xWriter.WriteEndElement()

    End Sub

    ''' <summary>
    ''' The number of strings picks the mode: 1 gives an acceptable value, 2 give min and max, 3
    ''' give acceptable, min and max. Any other count gives None.
    ''' </summary>
    Public Sub SetAnswers(ByVal saAnswers() As String)

        Select Case saAnswers.Length
            Case 1
                ' A blank single answer switches scoring off but leaves the stored acceptable
                ' value unchanged.
                If (Trim(saAnswers(0)) = String.Empty) Then
                    NumericValueType = NumericResponseValueType.None
                Else
                    _acceptableValue = GetDouble(saAnswers(0))
                    NumericValueType = NumericResponseValueType.CorrectOnly
                End If
            Case 2
                ' The setters are used here, so reversed input collapses the range. For "30","20":
                ' min=30 pushes max to 30, then max=20 pulls min down to 20, leaving 20..20.
                MinimumValue = GetDouble(saAnswers(0))
                MaximumValue = GetDouble(saAnswers(1))
                NumericValueType = NumericResponseValueType.RangeOnly
            Case 3
                ' The acceptable value is written raw, then the min and max setters clamp it into
                ' the range. For "5","10","20" it ends up as 10.
                _acceptableValue = GetDouble(saAnswers(0))
                MinimumValue = GetDouble(saAnswers(1))
                MaximumValue = GetDouble(saAnswers(2))
                NumericValueType = NumericResponseValueType.CorrectAndRange
            Case Else
                NumericValueType = NumericResponseValueType.None
        End Select
    End Sub

    ''' <summary>
    ''' Sets the response's State and points and returns the points. A response that matches gets
    ''' whatever KeywordValueType assigns. One that does not match, or is not numeric, gets
    ''' Incorrect.
    ''' </summary>
    Friend Overrides Function InternalScore(response As TTResponse) As Double
        If (IsNumeric(response.Response)) Then
            'Score according to internal values
            If ScoringInfo.KeywordValueType = TTValueType.NoValue Then
                response.State = TTValueType.NoValue
                response._points = 0
                Return response.Points
            Else
                Select Case NumericValueType
                    Case NumericResponseValueType.CorrectOnly
                        ' The response text is converted to Double for the comparison, so "5.0"
                        ' matches an acceptable value of 5.
                        If (response.Response = Me.AcceptableValue) Then
                            Return GetKeywordValue(response)
                        Else
                            response.State = TTValueType.Incorrect
                            response._points = ScoringInfo.Incorrect
                            Return response.Points
                        End If

                    ' In CorrectAndRange mode only the inclusive range decides the score; the
                    ' acceptable value plays no part. With range 1..10, both "1" and "10" match.
                    Case NumericResponseValueType.RangeOnly, NumericResponseValueType.CorrectAndRange
                        If (response.Response >= Me.MinimumValue AndAlso response.Response <= Me.MaximumValue) Then
                            Return GetKeywordValue(response)
                        Else
                            response.State = TTValueType.Incorrect
                            response._points = ScoringInfo.Incorrect
                            Return response.Points
                        End If

                    Case NumericResponseValueType.None
                        response.State = TTValueType.NoValue
                        response._points = 0
                        Return response.Points

                    Case Else
                        response.State = TTValueType.NoValue
                        response._points = 0
                        Return response.Points
                End Select
            End If
        Else
            ' Non-numeric text scores Incorrect unless the question is ungraded.
            If (ScoringInfo.KeywordValueType = TTValueType.NoValue) Then
                response.State = TTValueType.NoValue
                response._points = 0
                Return response.Points
            Else
                response.State = TTValueType.Incorrect
                response._points = ScoringInfo.Incorrect
                Return response.Points
            End If
        End If
    End Function

    ''' <summary>
    ''' KeywordValueType says what a match earns. If it is Incorrect, even an in-range answer scores
    ''' Incorrect. Any other value leaves the response's State and points as they were.
    ''' </summary>
    Private Function GetKeywordValue(response As TTResponse) As Double
        Select Case ScoringInfo.KeywordValueType
            Case TTValueType.Correct
                response.State = TTValueType.Correct
                response._points = ScoringInfo.Correct
            Case TTValueType.Incorrect
                response.State = TTValueType.Incorrect
                response._points = ScoringInfo.Incorrect
            Case TTValueType.NoValue
                response.State = TTValueType.NoValue
                response._points = 0
        End Select
        Return response.Points
    End Function

    ''' <summary>
    ''' Passing Nothing for oList uses the whole response set, as the parameterless overload does.
    ''' The statistics are weighted by VotingWeight. For example, 2 with weight 1 and 4 with weight
    ''' 3 give mean 14/4=3.5 and variance (2.25+0.75)/4=0.75.
    ''' </summary>
    Public Overrides Function GetResults(ByVal oList As System.Collections.Generic.ICollection(Of TTParticipant)) As TTResults
        Dim oNumericResult As TTResult
        Dim oNumericResults As New SortedList(Of Double, TTResult)

        Dim dblTotalResponses As Double = 0
        Dim oResult As New TTResults
        oResult.Title = Me.Text

        Dim dblMeanSum As Double = 0

        Dim lngMedianCount As Long = 0
        Dim blMedian As Boolean = False
        Dim blMedianHasExtra As Boolean = False

        ' Invalid responses are skipped entirely: they add nothing to the mean, the histogram or
        ' the totals.
        For Each r As TTResponse In GetRestrictedResponseSet(oList)
            If (Not r.Invalid) Then
                '' Average
                dblMeanSum += r.Response * r.VotingWeight

                '' Bar graph numeric
                If (Not oNumericResults.ContainsKey(r.Response)) Then
                    ' Buckets are keyed by numeric value, so "5" and "5.0" share a bucket. The
                    ' first text seen becomes its name, and the first response's State becomes its
                    ' ValueType.
                    oNumericResult = New TTResult(UCase(r.Response))
                    oNumericResult.Key = UCase(r.Response)
                    oNumericResults.Add(r.Response, oNumericResult)
                    oNumericResult.ValueType = r.State
                End If
                oNumericResults(r.Response).Count += r.VotingWeight
                dblTotalResponses += r.VotingWeight
                ' TotalCorrect counts responses, not weights.
                If (r.State = TTValueType.Correct) Then oResult.TotalCorrect += 1
            End If
        Next

        ' Calculate the basic statistics. With no valid responses the mean stays 0, as the
        ' variance below does.
        If dblTotalResponses <> 0 Then oResult.Mean = dblMeanSum / dblTotalResponses
        ' The accumulator is reused here for the sum of squared deviations.
        dblMeanSum = 0

        ' calculate the median and the standard deviation
        For Each oNumericResult In oNumericResults.Values
            ' calculate the part of the standard deviation for this value
            dblMeanSum += (oNumericResult.Key - oResult.Mean) ^ 2 * oNumericResult.Count

            ' calculate the median
            lngMedianCount = lngMedianCount + oNumericResult.Count
            ' The SortedList walks the values in ascending order, so the median is the first value
            ' whose cumulative weight passes half. For 1,2,3,4 (weight 1 each), the weight reaches
            ' exactly half at 2, and the next value gives (2+3)/2=2.5.
            If Not blMedian Then
                If (lngMedianCount * 2) = dblTotalResponses Then
                    oResult.Median = oNumericResult.Key
                    blMedianHasExtra = True
                ElseIf (lngMedianCount * 2) > dblTotalResponses Then
                    If blMedianHasExtra Then
                        oResult.Median = (oResult.Median + oNumericResult.Key) / 2
                    Else
                        oResult.Median = oNumericResult.Key
                    End If
                    blMedian = True
                End If
            End If

            oResult.AddResult(oNumericResult.Key, oNumericResult)
        Next

        If (dblTotalResponses = 0) Then
            oResult.Variance = 0
            oResult.StandardDeviation = 0
        Else
            ' The squared deviations are divided by the total weight, not by the total weight
            ' minus one.
            oResult.Variance = dblMeanSum / dblTotalResponses
            oResult.StandardDeviation = Math.Sqrt(dblMeanSum / dblTotalResponses)
        End If

        '' Auto correct
        Select Case NumericValueType
            ' CorrectValues is the display text for the answer key, formatted according to the
            ' mode.
            Case NumericResponseValueType.None
                oResult.CorrectValues = String.Empty
            Case NumericResponseValueType.CorrectAndRange
                oResult.CorrectValues = DisplayString(My.Resources.Localization.DisplayAcceptableMinAndMax, AcceptableValue, MinimumValue, MaximumValue)
            Case NumericResponseValueType.CorrectOnly
                oResult.CorrectValues = AcceptableValue
            Case NumericResponseValueType.RangeOnly
                oResult.CorrectValues = DisplayString(My.Resources.Localization.DisplayMinAndMax, MinimumValue, MaximumValue)
        End Select

        oResult.Participants = GetParticipantListCount(oList)
        ' Responders and Responses are both set to the summed voting weight, not to a count of
        ' devices.
        oResult.Responders = dblTotalResponses
        oResult.Responses = dblTotalResponses

        Return oResult
    End Function

    Public Overrides Function GetResults() As TTResults
        Return GetResults(Nothing)
    End Function

    ''' <summary>
    ''' Counts the weighted responses the answer key accepts, using the buckets in results. For
    ''' None, the count is 0.
    ''' </summary>
    Public Function GetMatchCount(ByVal results As TTResults) As Integer
        Dim iCount As Integer = 0

        If Me.NumericValueType = NumericResponseValueType.CorrectOnly Then
            ' The lookup is by bucket name, so it relies on the name being the same text as
            ' CStr(AcceptableValue).
            iCount = results.ResultByName(CStr(Me.AcceptableValue)).Count
        ElseIf Me.NumericValueType = NumericResponseValueType.CorrectAndRange Or (Me.NumericValueType = NumericResponseValueType.RangeOnly) Then
            For i As Integer = 0 To results.Results.Count - 1
                Dim result As TTResult = results.Results.Item(i)
                ' Bucket names are converted back to numbers, then tested against the inclusive
                ' range.
                Dim value As Double = result.Name

                If value >= Me.MinimumValue AndAlso value <= Me.MaximumValue Then
                    iCount = iCount + result.Count
                End If
            Next
        End If

        Return iCount
    End Function
End Class
