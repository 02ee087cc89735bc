' Handles the polling lifecycle of a slide and keeps its result display in step.
' InternalStartPolling serializes the question list and builds one StartPolling pipe message with
' flags for each object found on the slide. It sends that message, then any response-grid message,
' and only then sets IsPolling. EndPolling asks the client and then the server to close polling,
' waiting up to 2000 ms for each, and prefers the server's results. It passes them to ShowResults,
' writes the statistics shapes and checks conditional branching. ShowResults, SaveResults,
' ClearResults and ResetSlide share the _results field and the slide's tags, while
' ValidateReadOnlySlide and SaveSlide keep the slide's shapes and question XML consistent with
' what the tags record.
Imports System.IO
Imports System.Text
Imports Microsoft.Office.Core
Imports Turning.TTNamedPipe
Imports TTMessage = Turning.TTNamedPipe.TTMessage
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTSessionLibrary.TTQuestion
Imports Lorvonia.TTSessionLibrary.TTResults
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports TurningControls

Partial Public MustInherit Class TPPollingSlide
    Implements ITPSlide, ITPResultSlide

    ''' <summary>
    ''' Builds and sends everything the client needs to open a question. Pending answer and question
    ''' edits are applied first, so the XML that is sent matches the slide.
    ''' </summary>
    Protected Overridable Sub InternalStartPolling()
        TTLog.LogTrace(TTLog.LogEventType.ActionEvent, "Started StartPolling", Nothing)
        If AnswersNeedUpdated Then
            UpdateAnswers()
        End If
        UpdateQuestion()

        ' The whole question list is serialized, not just this question; the bytes are read back
        ' as UTF-8 text for the message.
        Dim strStream As MemoryStream = _question.Parent.SaveQuestionList()

        ' The array is sized from the stream's current position, so it holds exactly the bytes
        ' written so far. For example, a position of 500 gives indices 0 to 499. A position of 0
        ' gives an empty array and an empty question string.
        Dim bytes As Byte() = New Byte(CInt(strStream.Position - 1)) {}
        strStream.Position = 0
        strStream.Read(bytes, 0, bytes.Length)

        Dim sQuestionString As String = System.Text.Encoding.UTF8.GetString(bytes)

        Dim message As TTMessage = ControlModule.g_oPipeClient.CreateMessage(Messages.ClientMessages.ClientMessage_StartPolling)
        'attach the XML as a string
        message.Value("Question") = sQuestionString
        ' Message values are strings, so the slide index and the read-only flag are converted with
        ' CStr.
        message.Value("SlideIndex") = CStr(_slide.SlideIndex)
        message.Value("IsReadOnly") = CStr(_question.IsReadOnly)
        ' The tag comparison ignores case, so "true" and "TRUE" also count; any other value,
        ' including an empty tag, leaves the key out.
        If _slide.Tags("IsPictureSlide").ToUpper = "True".ToUpper Then
            message.Value("PictureSlide") = "True"
        End If

        ' The countdown and response-counter flags are set only when the named shape exists; when
        ' it is absent the key is omitted rather than set to "False".
        If Common.GetShape(_slide, "TPCountdown") IsNot Nothing Then
            message.Value("CountdownTimer") = "True"
        End If

        If Common.GetShape(_slide, "TPResponseCounter") IsNot Nothing Then
            message.Value("ResponseCounter") = "True"
        End If

        ' The same chart shape drives the chart flags below and the ClearChart call later on.
        Dim shpChart As PowerPoint.Shape = Common.GetShape(_slide, "TPChart")

        ' The correct answer indicator is detected through its own class rather than by a fixed
        ' shape name.
        If TPCorrectAnswerIndicator.ExistsOnSlide(_slide) Then 'correct answer indicator
            message.Value("CorrectAnswerIndicator") = "True"
        End If

        'chart colors
        shpChart = Common.GetShape(_slide, "TPChart")
        ' HasChart is always written, either True or False, so the receiver can rely on it being
        ' present.
        If shpChart IsNot Nothing Then
            message.Value("HasChart") = "True"
            message.Value("ChartColors") = GetChartColors(shpChart)

            'chart display type
            If shpChart.Tags("NumberFormat") <> "" Then
                ' The tag holds a number. Only ABS_COUNT means raw counts; any other number is
                ' sent as a percentage display. A non-numeric tag makes CDbl throw and aborts the
                ' start.
                If CDbl(shpChart.Tags("NumberFormat")) = TTTPSettings.DataValueFormat.ABS_COUNT Then
                    message.Value("ChartDisplaysPercent") = "False"
                Else
                    message.Value("ChartDisplaysPercent") = "True"
                End If
            End If

            'chart label type
            If shpChart.Tags("LabelFormat") <> "" Then
                ' Only BULLETS is sent as BULLETS; every other label format is reported as TEXT.
                If CDbl(shpChart.Tags("LabelFormat")) = TPChart.TpChartLabelType.BULLETS Then
                    message.Value("ChartLabelType") = "BULLETS"
                Else
                    message.Value("ChartLabelType") = "TEXT"
                End If
            End If
        Else
            message.Value("HasChart") = "False"
        End If

        'stats
        For Each shape As PowerPoint.Shape In Me._slide.Shapes
            ' Every shape whose name starts with "TPStat" is inspected. Several shapes of the same
            ' stat type just set the same key again.
            If shape.Name.StartsWith("TPStat") Then
                If shape.Tags("Type") <> "" Then
                    ' The Type tag must be an exact enum name; Enum.Parse throws on anything else.
                    ' Unknown but valid types fall to Case Else and add nothing.
                    Dim eType As TPStats.TpStatsType = CType([Enum].Parse(GetType(TPStats.TpStatsType), shape.Tags("Type")), TPStats.TpStatsType)
                    Select Case eType
                        Case TPStats.TpStatsType.MEAN
                            message.Value("Mean") = "True"
                        Case TPStats.TpStatsType.MEDIAN
                            message.Value("Median") = "True"
                        Case TPStats.TpStatsType.VARIANCE
                            message.Value("Variance") = "True"
                        Case TPStats.TpStatsType.STANDARD_DEVIATION
                            message.Value("StandardDeviation") = "True"
                        Case Else
                    End Select
                End If
            End If
        Next

        ' Records the slide's parent presentation as one that has been polled.
        ControlModule.AddPolledPresentation(Me._slide.Parent)

        ' The chart is cleared before the message goes out, so no earlier results stay visible
        ' while the new poll runs.
        If (_chart IsNot Nothing) AndAlso (shpChart IsNot Nothing) Then
            _chart.ClearChart(_question, shpChart, _slide)
        End If

        'get the slide as an image (as HTML) for response ware
        message.Value("QuestionHTML") = GetSlideImageHTML()

        ' The hot spot image is attached only when the slide is a HotSpot slide and also contains
        ' the hot spot shape; it is sent as base64 PNG text.
        If Common.GetShape(PowerPointSlide, "TWHotSpotShape") IsNot Nothing AndAlso SlideType = ITPSlide.TPSlideType.HotSpot Then
            message.Value("HotSpotImage") = HotSpotImage.FetchImageBase64Png(PowerPointSlide)
        End If

        ' The main StartPolling message must go out before the grid message below, so the question
        ' is open when the grid request arrives.
        ControlModule.g_oPipeClient.SendMessage(message)
        message = Nothing

        'response grids
        Dim gridmessage As TTMessage = Nothing
        ' Each grid setting maps to its own message: TABLE to grid 12, RESPONSE to grid 8,
        ' NONRESPONSE to grid 5. Any other value sends no grid message.
        Select Case _question.ResponseGrid
            Case TTResponseGrid.TABLE
                gridmessage = ControlModule.g_oPipeClient.CreateMessage(Messages.ClientMessages.ClientMessage_ShowResponseGrid12)
                ControlModule.g_oPipeClient.SendMessage(gridmessage)
            Case TTResponseGrid.RESPONSE
                gridmessage = ControlModule.g_oPipeClient.CreateMessage(Messages.ClientMessages.ClientMessage_ShowResponseGrid8)
                ControlModule.g_oPipeClient.SendMessage(gridmessage)
            Case TTResponseGrid.NONRESPONSE
                gridmessage = ControlModule.g_oPipeClient.CreateMessage(Messages.ClientMessages.ClientMessage_ShowResponseGrid5)
                ControlModule.g_oPipeClient.SendMessage(gridmessage)
        End Select

        ' The stream is closed only after all messages are sent. An exception earlier in the
        ' method skips this line and leaves IsPolling unchanged.
        strStream.Close()


        ' IsPolling becomes true only after every start message has been sent.
        Me.IsPolling = True

        ' Live results are requested as a separate message after polling has started, and only
        ' when the slide uses live polling.
        If (ControlModule.UseLivePolling(_slide)) Then
            Dim liveMessage As TTMessage = ControlModule.g_oPipeClient.CreateMessage(Messages.ClientMessages.ClientMessage_StartLiveResultsForRenpy)
            ControlModule.g_oPipeClient.SendMessage(liveMessage)
        End If

        TTLog.LogTrace(TTLog.LogEventType.ActionEvent, "Ended StartPolling", Nothing)
    End Sub

    ''' <summary>
    ''' Closes polling on the client and then on the server, shows the final results, and then
    ''' handles statistics, branching and slide-show advance. endSlideShow suppresses the branching
    ''' check; autoAdvanceAfterObjects moves the show to the next step once results are shown.
    ''' </summary>
    Public Sub EndPolling(Optional ByVal endSlideShow As Boolean = False, Optional ByVal autoAdvanceAfterObjects As Boolean = False, Optional ByVal fromCountdownExpire As Boolean = False)
        TTLog.LogTrace(TTLog.LogEventType.ActionEvent, "Started EndPolling", Nothing)

        Dim oResults As TTResults = Nothing

        'Close Question On Client
        Dim message As TTMessage = ControlModule.g_oPipeClient.GetData(ControlModule.g_oPipeClient.CreateMessage(Messages.ClientMessages.ClientMessage_EndPolling), 2000) '2 seconds is excessive but will allow the client to show results if applicable

        ' Polling is marked as ended before any results are processed, so ribbon controls
        ' refreshed below see the new state.
        Me.IsPolling = False

        ' Ribbon refresh applies only when the PowerPoint version is newer than 2003 and a ribbon
        ' object exists; each named control is invalidated so its state is queried again.
        If ControlModule.PowerPointVersion > POWERPOINT2003 AndAlso Not Common.g_oTPRibbon Is Nothing Then
            Common.g_oTPRibbon.InvalidateControl(My.Resources.Localization.ResetText)
            Common.g_oTPRibbon.InvalidateControl("PollingSource")
            Common.g_oTPRibbon.InvalidateControl("RTR")
            Common.g_oTPRibbon.InvalidateControl("ParticipantList")
            Common.g_oTPRibbon.InvalidateControl("Receiver")
            Common.g_oTPRibbon.InvalidateControl("Manage")
            Common.g_oTPRibbon.InvalidateControl("LoadList")
            Common.g_oTPRibbon.InvalidateControl("Continue")
            Common.g_oTPRibbon.InvalidateControl("Settings")
        End If

        ' Client results serve as a fallback; the server reply below replaces them whenever it
        ' yields a non-null result.
        If message IsNot Nothing Then
            oResults = ControlModule.GetResults(message.Value("Results"))
        End If


        'Close Question On Server
        message = ControlModule.g_oPipeClient.CreateMessage(Messages.ClientMessages.ClientMessage_EndPollingRelay)
        ' The server closes the question identified by its GUID, which is sent as text.
        message.Value("QuestionID") = _question.GUID.ToString
        message = ControlModule.g_oPipeClient.GetData(message, 2000) '2000ms = 2 seconds is excessive but will allow the Server to Get results if applicable

        ' Pumps pending Windows messages so the UI can update after the two blocking waits.
        System.Windows.Forms.Application.DoEvents()

        If message IsNot Nothing Then
            Dim result As TTResults = ControlModule.GetResults(message.Value("Results"))
            If result IsNot Nothing Then
                oResults = result
            End If
        End If

        ' Results are shown only when at least one side returned them. With no results, the slide
        ' keeps what it had.
        If oResults IsNot Nothing Then 'Always show the results on the slide.
            ShowResults(oResults, False)

            ' For version-2 word cloud slides that show results, the slide is displayed again with
            ' a 0.2 value so the new content appears.
            If SlideType = ITPSlide.TPSlideType.WordCloudSlideV2 AndAlso _question.ShowResults Then
                Common.ShowSlide(Me.PowerPointSlide.SlideIndex, 0.2F)
            End If
        End If

        ' The timer is stopped only when exactly one countdown object is registered; zero or
        ' several are left alone.
        Dim lstCountdownTimers As List(Of iTPSlideObject) = GetSlideObject(iTPSlideObject.TpSlideObjectType.COUNTDOWN_TIMER)
        If lstCountdownTimers.Count = 1 Then
            Dim countdownTimer As TPCountdownTimer = lstCountdownTimers(0)
            If countdownTimer IsNot Nothing Then
                countdownTimer.StopCountdownTimer(Me, Me.SlideType)
            End If
        End If


        'Sets All statistics good and ready
        Dim shpCurrentStat As PowerPoint.Shape = TPStats.GetStatsShape(_slide, TPStats.TpStatsType.MEAN)
        ' Each of the four stat shapes that exists is filled with its value formatted to two
        ' decimals. requiredStat records whether any was written.
        Dim statmessage As TTMessage
        Dim requiredStat As Boolean = False
        ' Both the results and the shape are needed; with no results, no stat text changes and no
        ' statistics message is sent.
        If oResults IsNot Nothing AndAlso shpCurrentStat IsNot Nothing Then
            TPSlideObject.WriteTextImageToShape(shpCurrentStat, Common.DisplayString(My.Resources.Localization.MeanX, Common.MyFormatNumber(oResults.Mean, 2)))
            requiredStat = True
        End If

        shpCurrentStat = TPStats.GetStatsShape(_slide, TPStats.TpStatsType.MEDIAN)
        If oResults IsNot Nothing AndAlso shpCurrentStat IsNot Nothing Then
            TPSlideObject.WriteTextImageToShape(shpCurrentStat, Common.DisplayString(My.Resources.Localization.MedianX, Common.MyFormatNumber(oResults.Median, 2)))
            requiredStat = True
        End If

        shpCurrentStat = TPStats.GetStatsShape(_slide, TPStats.TpStatsType.STANDARD_DEVIATION)
        If oResults IsNot Nothing AndAlso shpCurrentStat IsNot Nothing Then
            TPSlideObject.WriteTextImageToShape(shpCurrentStat, Common.DisplayString(My.Resources.Localization.StandardDeviationX, Common.MyFormatNumber(oResults.StandardDeviation, 2)))
            requiredStat = True
        End If

        shpCurrentStat = TPStats.GetStatsShape(_slide, TPStats.TpStatsType.VARIANCE)
        If oResults IsNot Nothing AndAlso shpCurrentStat IsNot Nothing Then
            TPSlideObject.WriteTextImageToShape(shpCurrentStat, Common.DisplayString(My.Resources.Localization.VarianceX, Common.MyFormatNumber(oResults.Variance, 2)))
            requiredStat = True
        End If

        ' RecordStatistics is sent once, however many stat shapes were filled.
        If requiredStat Then 'We only want to send if statistic is in fact working. 
            statmessage = ControlModule.g_oPipeClient.CreateMessage(Messages.ClientMessages.ClientMessage_RecordStatistics)
            statmessage.Value("UsedStatObject") = CStr(True)
            ControlModule.g_oPipeClient.SendMessage(statmessage)
        End If

        'Check for branching AFTER the results have been computed
        Dim branch As Integer = 0
        ' Branching is checked only after results are final, and never when the show is ending. A
        ' result of 0 or less leaves m_BranchSlide untouched.
        If Not endSlideShow Then
            branch = ConditionalBranching.CheckBranches(_slide, oResults)
            If branch > 0 Then
                ControlModule.m_BranchSlide = branch
            End If
        End If

        ' Advances the first slide-show window only if one is open.
        If autoAdvanceAfterObjects AndAlso Common.PPApp.SlideShowWindows.Count > 0 Then
            Common.PPApp.SlideShowWindows.Item(1).View.Next()
        End If

        ' With no slide show running, the client is asked whether to end the session.
        If Common.PPApp.SlideShowWindows.Count = 0 Then
            ControlModule.g_oPipeClient.SendMessage(ControlModule.g_oPipeClient.CreateMessage(Messages.ClientMessages.ClientMessage_AskEndSession))
        End If

        TTLog.LogTrace(TTLog.LogEventType.ActionEvent, "Ended EndPolling", Nothing)
    End Sub

    ''' <summary>
    ''' Redraws the slide from the last results ShowResults stored. When those are Nothing,
    ''' ShowResults falls back to default results.
    ''' </summary>
    Public Sub RefreshResults()
        ShowResults(_results)
    End Sub

    ''' <summary>
    ''' Renders results into the results table, the keywords table and the chart. isLiveResults
    ''' blanks the keywords table so correct values aren't revealed while polling is live.
    ''' </summary>
    Public Overridable Sub ShowResults(results As TTResults, Optional ByVal isLiveResults As Boolean = False)
        ' A Static local in an instance method is kept per object. A nested call on the same slide
        ' object during rendering is dropped, not queued, and AfterShowResults is not run for it.
        Static bBusy As Boolean 'static keeps its value from previous calls

        Dim index As Integer
        Dim divisor As Double = 1

        Dim shpResults As PowerPoint.Shape = Nothing
        Dim shpKeywords As PowerPoint.Shape = Nothing
        Dim shpChart As PowerPoint.Shape = Nothing

        Dim cellText As String

        If Not bBusy Then
            TTLog.LogTrace(TTLog.LogEventType.ActionEvent, "Started", Nothing)
            Try
                bBusy = True

                ' Culture is set before any numbers are formatted and restored in Finally, so a
                ' failed render doesn't leave the culture changed.
                Common.SetCulture(Nothing) 'Set the culture because decimal responses from participants caused errors

                'New code for the "loading" of the results
                If results Is Nothing Then
                    results = TPChart.GenerateDefaultResults(_question, 1.0)
                Else
                    _results = results
                End If


                'Display number of responses in table (if possible)
                shpResults = Common.GetShape(_slide, "TPResults")
                If shpResults IsNot Nothing AndAlso shpResults.HasTable Then
                    Select Case ControlModule.g_oSettings.TPResponseDivisor
                        Case TTTPSettings.ResponseDivisor.RESPONSES
                            divisor = results.Responses
                        Case TTTPSettings.ResponseDivisor.PARTICIPANTS
                            divisor = results.Participants
                        Case Else
                            divisor = results.Responders
                    End Select
                    If divisor = 0 Then
                        divisor = 1
                    End If

                    Dim tblResults As PowerPoint.Table = shpResults.Table
                    ' Row 1 is the header, so row r shows result r - 2. For example, with Offset
                    ' 5, row 2 gets rank "6" and the name of result 0. Rows beyond the result
                    ' count are blanked.
                    For index = 2 To tblResults.Rows.Count
                        If results.Results.Count > index - 2 Then
                            tblResults.Cell(index, 1).Shape.TextFrame.TextRange.Text = (index - 1 + results.Offset).ToString
                            cellText = results.Result(index - 2).Name

                            ' Names longer than 14 characters become the first 12 characters plus
                            ' "...". A 20-character name is shown as 15 characters.
                            If cellText.Length > 14 Then
                                cellText = cellText.Substring(0, 12) & "..."
                            End If

                            tblResults.Cell(index, 2).Shape.TextFrame.TextRange.Text = cellText
                        Else
                            tblResults.Cell(index, 1).Shape.TextFrame.TextRange.Text = String.Empty
                            tblResults.Cell(index, 2).Shape.TextFrame.TextRange.Text = String.Empty
                        End If
                    Next

                    ' The shape is given its fixed name again, so GetShape can still find it by
                    ' "TPResults" afterwards.
                    shpResults.Name = "TPResults"
                End If

                shpKeywords = Common.GetShape(_slide, "TPKeywords")
                ' The keywords table is filled only for questions that use the correct answer
                ' indicator. Cell(1,1) holds the correct values and Cell(2,1) the match count.
                If shpKeywords IsNot Nothing AndAlso shpKeywords.HasTable AndAlso _question.UseCorrectAnswerIndicator Then
                    Dim tblKeywords As PowerPoint.Table = shpKeywords.Table
                    cellText = results.CorrectValues
                    ' Correct values are shortened by the same 14-to-12 rule as the result names.
                    If cellText.Length > 14 Then
                        cellText = cellText.Substring(0, 12) & "..."
                    End If

                    If isLiveResults = False Then
                        tblKeywords.Cell(1, 1).Shape.TextFrame.TextRange.Text = My.Resources.Localization.ValuesColon & " " & cellText
                        tblKeywords.Cell(2, 1).Shape.TextFrame.TextRange.Text = My.Resources.Localization.ValueMatchesColon & " " & CStr(results.TotalCorrect)
                    Else
                        tblKeywords.Cell(1, 1).Shape.TextFrame.TextRange.Text = String.Empty
                        tblKeywords.Cell(2, 1).Shape.TextFrame.TextRange.Text = String.Empty
                    End If
                End If


                shpChart = Common.GetShape(_slide, "TPChart")
                If shpChart IsNot Nothing Then
                    'what is the chart type?
                    If shpChart.Tags("Type") <> "" Then
                        Dim eChartType As ITPChart.TpChartType = CType([Enum].Parse _
                            (GetType(ITPChart.TpChartType), shpChart.Tags("Type")), ITPChart.TpChartType)
                    End If

                    ' Chart drawing is handed to the slide's chart object together with the stored
                    ' number format.
                    _chart.ShowResults(results, shpChart, _numberFormat, _slide)

                    'refresh slide if chart is visible
                    If shpChart.Visible Then
                        ' The slide is refreshed only for a visible chart. A RESPONSESONLY chart
                        ' on versions before 2010 also advances the first slide-show window, so it
                        ' assumes a show is running.
                        RefreshSlide(shpChart)
                        If ChartType = ITPChart.TpChartType.RESPONSESONLY AndAlso ControlModule.PowerPointVersion < POWERPOINT2010 Then
                            Common.PPApp.SlideShowWindows.Item(1).View.Next()
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Any rendering error is logged and swallowed; callers such as EndPolling continue
                ' as if rendering succeeded.
                TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "Exception: " & ex.Message, ex.StackTrace)
            Finally
                Common.RestoreCulture()
                bBusy = False
            End Try
            AfterShowResults()
            TTLog.LogTrace(TTLog.LogEventType.ActionEvent, "Ended", Nothing)
        End If

    End Sub

    Public Overridable Sub ShowRawResults(results As TTResults)
        ShowResults(results)
    End Sub

    Protected Sub AfterShowResults()
    End Sub

    ''' <summary>
    ''' Tags.Add replaces an existing tag of the same name, so each save overwrites the previous
    ''' results. HasResults is set only after the results text is stored.
    ''' </summary>
    Public Overridable Sub SaveResults(results As TTResults)
        _slide.Tags.Add("Results", results.Save())
        _slide.Tags.Add("HasResults", "True")
    End Sub


    ''' <summary>
    ''' Resets the tags to the no-results state and drops the in-memory results, so later refreshes
    ''' render default results.
    ''' </summary>
    Public Overridable Sub ClearResults()
        _slide.Tags.Add("HasResults", "False")
        _slide.Tags.Add("Results", "")
        _results = Nothing
    End Sub

    ''' <summary>
    ''' Removes blank paragraphs, removes a trailing line break, and keeps at most ten paragraphs in
    ''' the range.
    ''' </summary>
    Public Sub ClearEmptyParagraphs(ByRef textRange As PowerPoint.TextRange)
        ' Walks from the last index down to 1, so deleting a paragraph doesn't shift the indexes
        ' still to be visited.
        For i As Integer = textRange.Count To 1 Step -1
            If textRange.Paragraphs(i).Text.Replace(vbCr, "") = "" Then
                textRange.Paragraphs(i).Delete()
            ElseIf textRange.Paragraphs(i).Text.Replace(vbCrLf, "") = "" Then
                textRange.Paragraphs(i).Delete()
            End If
        Next
        ' Deletes the final character when the text ends with a line break, so no empty paragraph
        ' remains at the end.
        If textRange.Text.EndsWith(vbCr) Then
            textRange.Characters(textRange.Characters(, -1).Count, 1).Delete()
        ElseIf textRange.Text.EndsWith(vbCrLf) Then
            textRange.Characters(textRange.Characters(, -1).Count, 1).Delete()
        End If
        ' On versions newer than 2003, carriage returns still inside the last paragraph's text are
        ' stripped out.
        If ControlModule.PowerPointVersion > POWERPOINT2003 AndAlso textRange.Paragraphs(textRange.Count).Text.Replace(vbCr, "") <> textRange.Paragraphs(textRange.Count).Text Then
            textRange.Paragraphs(textRange.Count).Text = textRange.Paragraphs(textRange.Count).Text.Replace(vbCr, "")
        ElseIf ControlModule.PowerPointVersion > POWERPOINT2003 AndAlso textRange.Paragraphs(textRange.Count).Text.Replace(vbCrLf, "") <> textRange.Paragraphs(textRange.Count).Text Then
            textRange.Paragraphs(textRange.Count).Text = textRange.Paragraphs(textRange.Count).Text.Replace(vbCrLf, "")
        End If
        ' Anything past the tenth is deleted in one call. For example, a count of 13 deletes three
        ' items starting at index 11, leaving ten.
        If textRange.Count > 10 Then
            textRange.Paragraphs(11, textRange.Count - 10).Delete()
        End If
    End Sub

    ''' <summary>
    ''' Only slides tagged read-only are checked. The tags record the expected shape count and the
    ''' shape names, separated by line feeds, and the slide's shapes are brought back to that list.
    ''' </summary>
    Private Sub ValidateReadOnlySlide()
        If _slide.Tags("IsReadOnly").ToUpper = "True".ToUpper Then      'Added toupper
            If _slide.Tags("ReadOnlyShapeCount") <> "" Then
                If _slide.Shapes.Count <> CInt(_slide.Tags("ReadOnlyShapeCount")) Then
                    If _slide.Tags("ReadOnlyShapes") <> "" Then
                        Dim lReadOnlyShapes() As String = Split(_slide.Tags("ReadOnlyShapes"), vbLf)
                        Dim bFound As Boolean
                        ' With more shapes than recorded, every shape whose name isn't on the list
                        ' is deleted. The loop runs from the last shape to the first, so deletions
                        ' don't disturb indexes still to be checked.
                        If _slide.Shapes.Count > CInt(_slide.Tags("ReadOnlyShapeCount")) Then
                            For index1 As Integer = _slide.Shapes.Count To 1 Step -1
                                bFound = False
                                For index2 As Integer = lReadOnlyShapes.Length - 1 To 0 Step -1
                                    If _slide.Shapes.Item(index1).Name = lReadOnlyShapes(index2) Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                                If bFound = False Then
                                    _slide.Shapes.Item(index1).Delete()
                                End If
                            Next
                        Else
                            ' Otherwise there are fewer shapes than recorded, and each listed name
                            ' with no matching shape is recreated by its own builder. For example,
                            ' a missing "TPResults" gets a new results table.
                            For index1 As Integer = 0 To lReadOnlyShapes.Length - 1
                                bFound = False
                                For index2 As Integer = 1 To _slide.Shapes.Count
                                    If lReadOnlyShapes(index1) = _slide.Shapes.Item(index2).Name Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                                If bFound = False Then
                                    If lReadOnlyShapes(index1) = "TPChart" Then
                                        ' Recreated objects take their slide type from
                                        ' g_oCurrentEditTPSlide, not from this slide, so that
                                        ' field must be set whenever validation runs.
                                        AddChart(TPSlides.g_oCurrentEditTPSlide.SlideType, TPSlides.GetDefaultChartType(), False)
                                    ElseIf lReadOnlyShapes(index1) = "TPQuestion" Then
                                        RepairQuestionShape()
                                    ElseIf lReadOnlyShapes(index1) = "TPAnswers" Then
                                        RepairAnswersShape()
                                    ElseIf lReadOnlyShapes(index1) = "TPCountdown" OrElse lReadOnlyShapes(index1) = "TPCountdownTrigger" Then
                                        AddCountdownTimer(TPSlides.g_oCurrentEditTPSlide.SlideType, TPCountdownTimer.TpCountdownType.SQUARE).SetTime(_slide, _question.CountdownTime)
                                    ElseIf lReadOnlyShapes(index1) = "TPResults" Then
                                        AddResultsTable(_slide)
                                    ElseIf lReadOnlyShapes(index1) = "TPKeywords" Then
                                        AddKeywordsTable(_slide, -1, -1)
                                    ElseIf lReadOnlyShapes(index1) = "TPGrid" Then
                                        AddGrid(TPSlides.g_oCurrentEditTPSlide.SlideType, ControlModule.g_oSettings.TPResponseGridType)
                                    ElseIf lReadOnlyShapes(index1).StartsWith("CAI") Then
                                        AddCorrectAnswerIndicator(TPSlides.g_oCurrentEditTPSlide.SlideType, TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.CHECKMARK)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If

                ' The question shape is checked even when the shape count matches, so a renamed or
                ' replaced question shape is still repaired.
                If Common.GetShape(_slide, "TPQuestion") Is Nothing Then
                    RepairQuestionShape()
                End If
                If SlideType = ITPSlide.TPSlideType.ComparativeLinkSlide OrElse _
                    SlideType = ITPSlide.TPSlideType.DemographicComparisonSlide OrElse _
                    SlideType = ITPSlide.TPSlideType.GroupAssignmentSlide OrElse _
                    SlideType = ITPSlide.TPSlideType.MultiChoiceSlide OrElse _
                    SlideType = ITPSlide.TPSlideType.PriorityRankingSlide OrElse _
                    SlideType = ITPSlide.TPSlideType.RankingChartSlide OrElse _
                    SlideType = ITPSlide.TPSlideType.TeamAssignmentSlide OrElse _
                    SlideType = ITPSlide.TPSlideType.TrueFalse OrElse _
                    SlideType = ITPSlide.TPSlideType.WagerSlide Then
                    ' Only the listed answer-based slide types need an answers shape; other types
                    ' are not repaired.
                    If Common.GetShape(_slide, "TPAnswers") Is Nothing Then
                        RepairAnswersShape()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linear filter over the registered slide objects. It returns a new list, which is empty when
    ''' nothing matches.
    ''' </summary>
    Public Overridable Function GetSlideObject(iObject As iTPSlideObject.TpSlideObjectType) As List(Of iTPSlideObject) Implements ITPSlide.GetSlideObject
        Dim foundSlideObjects As New List(Of iTPSlideObject)
        For index As Integer = 0 To _slideObjects.Count - 1
            If (_slideObjects(index).SlideObjectType) = iObject Then
                foundSlideObjects.Add(_slideObjects(index))
            End If
        Next
        Return foundSlideObjects
    End Function

    ''' <summary>
    ''' ResetChart and ClearResults run first, so the stored results are gone before the
    ''' placeholders are written back.
    ''' </summary>
    Public Overridable Sub ResetSlide() Implements ITPSlide.ResetSlide
        ResetChart()
        ClearResults()
        Dim shpCurrentStat As PowerPoint.Shape = Nothing

        Dim shpKeywords As PowerPoint.Shape = Common.GetShape(_slide, "TPKeywords")
        If shpKeywords IsNot Nothing AndAlso shpKeywords.HasTable Then
            Dim tableKeywords As PowerPoint.Table = shpKeywords.Table
            ' Errors while blanking the keywords cells are ignored, so the shape is still renamed
            ' and the rest of the reset continues.
            Try
                tableKeywords.Cell(1, 1).Shape.TextFrame.TextRange.Text = ""
                tableKeywords.Cell(2, 1).Shape.TextFrame.TextRange.Text = ""
            Catch ex As Exception
            End Try
            shpKeywords.Name = "TPKeywords"
        End If

        Dim shpResults As PowerPoint.Shape = Common.GetShape(_slide, "TPResults")
        If shpResults IsNot Nothing Then
            If shpResults.HasTable Then
                Dim tableResults As PowerPoint.Table = shpResults.Table
                ' The header row gets its localized labels back. Ranks restart at 1 with no
                ' offset, and bold is cleared on every data row.
                tableResults.Cell(1, 1).Shape.TextFrame.TextRange.Text = My.Resources.Localization.Rank
                tableResults.Cell(1, 2).Shape.TextFrame.TextRange.Text = My.Resources.Localization.Responses
                For index As Integer = 2 To tableResults.Rows.Count
                    tableResults.Cell(index, 1).Shape.TextFrame.TextRange.Text = CStr(index - 1)
                    tableResults.Cell(index, 1).Shape.TextFrame.TextRange.Font.Bold = MsoTriState.msoFalse
                    tableResults.Cell(index, 2).Shape.TextFrame.TextRange.Text = ""
                    tableResults.Cell(index, 2).Shape.TextFrame.TextRange.Font.Bold = MsoTriState.msoFalse
                Next
                ' Row 7 gets the localized catch-all label, so the results table is expected to
                ' have at least seven rows.
                tableResults.Cell(7, 2).Shape.TextFrame.TextRange.Text = My.Resources.Localization.Other
                shpResults.Name = "TPResults"
            End If
        End If

        Dim shpCurrent As PowerPoint.Shape = Common.GetShape(_slide, "TPCountdown")
        If shpCurrent IsNot Nothing Then
            Dim timer As TPCountdownTimer = TPCountdownTimer.LoadCountdownTimer(shpCurrent)
            Dim iTime As Integer
            ' The timer gets the seconds stored on the shape, or the global default when that tag
            ' is empty, and the shape is made visible again.
            If shpCurrent.Tags("TPCountdownSeconds") <> "" Then
                iTime = CInt(shpCurrent.Tags("TPCountdownSeconds"))
            Else
                iTime = ControlModule.g_oSettings.DefaultCountdownTime
            End If
            If timer IsNot Nothing Then
                timer.SetTime(_slide, iTime)
            End If
            shpCurrent.Visible = MsoTriState.msoTrue
        End If

        shpCurrent = Common.GetShape(_slide, "TPResponseCounter")
        If shpCurrent IsNot Nothing Then
            TPSlideObject.WriteTextImageToShape(shpCurrent, My.Resources.Localization.ResponseCounter)
        End If

        shpCurrentStat = TPStats.GetStatsShape(_slide, TPStats.TpStatsType.MEAN)
        If shpCurrentStat IsNot Nothing Then
            ' Stat shapes show their localized label with an empty value until new results arrive.
            TPSlideObject.WriteTextImageToShape(shpCurrentStat, Common.DisplayString(My.Resources.Localization.MeanX, ""))
        End If

        shpCurrentStat = TPStats.GetStatsShape(_slide, TPStats.TpStatsType.MEDIAN)
        If shpCurrentStat IsNot Nothing Then
            TPSlideObject.WriteTextImageToShape(shpCurrentStat, Common.DisplayString(My.Resources.Localization.MedianX, ""))
        End If

        shpCurrentStat = TPStats.GetStatsShape(_slide, TPStats.TpStatsType.VARIANCE)
        If shpCurrentStat IsNot Nothing Then
            TPSlideObject.WriteTextImageToShape(shpCurrentStat, Common.DisplayString(My.Resources.Localization.VarianceX, ""))
        End If

        shpCurrentStat = TPStats.GetStatsShape(_slide, TPStats.TpStatsType.STANDARD_DEVIATION)
        If shpCurrentStat IsNot Nothing Then
            TPSlideObject.WriteTextImageToShape(shpCurrentStat, Common.DisplayString(My.Resources.Localization.StandardDeviationX, ""))

        End If

        ' The grid and prompt shapes are made visible again, since they may have been hidden
        ' during a poll.
        Dim grid As PowerPoint.Shape = Common.GetShape(_slide, "TPGrid")
        If grid IsNot Nothing Then
            grid.Visible = MsoTriState.msoTrue
        End If

        Dim prompt As PowerPoint.Shape = Common.GetShape(_slide, "TPPrompt")
        If prompt IsNot Nothing Then
            prompt.Visible = MsoTriState.msoTrue
        End If

        'New code with screenshots
        If Not ControlModule.g_oSettings.ResponseWareTextOnly AndAlso ControlModule.g_oSettings.ResponseWareRender = TTTPSettings.ResponseWareRendering.SLIDE_EXPORT Then
            Dim slideShot = SlideShotManager.SlideShotImage(_question.GUID.ToString & "." & CStr(_slide.SlideIndex), _slide)
        End If
    End Sub

    ''' <summary>
    ''' Stores the slide type and the serialized question list in the slide's tags. This is skipped
    ''' while isLoading is set, so loading a slide doesn't write back what it is reading.
    ''' </summary>
    Public Sub SaveSlide() Implements ITPSlide.SaveSlide
        If Not isLoading Then
            TTLog.LogTrace(TTLog.LogEventType.ActionEvent, "Started Save Slide", Nothing)

            Dim type As String = System.Enum.GetName(GetType(ITPSlide.TPSlideType), SlideType)
            ' Tags are written only when the value differs, so a save with nothing changed leaves
            ' the slide untouched.
            If _slide.Tags("Type") <> type Then
                _slide.Tags.Add("Type", type)
            End If

            Dim strStream As MemoryStream = _question.Parent.SaveQuestionList()

            ' Uses the same read-back of the serialized stream as InternalStartPolling. A stream
            ' position of 0 gives an empty XML string.
            Dim bytes As Byte() = New Byte(CInt(strStream.Position - 1)) {}
            strStream.Position = 0
            strStream.Read(bytes, 0, bytes.Length)

            Dim sQuestionString As String = System.Text.Encoding.UTF8.GetString(bytes)

            If _slide.Tags("TPQuestionXML") <> sQuestionString Then
                _slide.Tags.Add("TPQuestionXML", sQuestionString)
            End If

            strStream.Close()

            TTLog.LogTrace(TTLog.LogEventType.ActionEvent, "Ended Save Slide", Nothing)
        End If

    End Sub


End Class
