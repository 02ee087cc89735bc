' Base class for PowerPoint slides that host a poll question. It rebuilds the question from XML
' kept in slide tags, rebuilds in-memory slide objects from specially named shapes, and answers
' questions about the slide by reading shape names and tags. LoadSlide (for an existing slide) or
' PopulateSlide (for a new one) must run first, because nearly every other member reads `_slide`
' or `_question` without a null check. UpdateSlide then re-attaches polling, grid, chart and
' slide-object shapes using the state that LoadSlide collected.
Imports System.IO
Imports System.Text

Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Imports Lorvonia.TTSessionLibrary
Imports System.Linq
Imports System.Threading
Imports PPTAddin.PowerPointConvienceMethods
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Partial Public MustInherit Class TPPollingSlide
    Implements ITPSlide, ITPResultSlide

    ''' <summary>
    ''' Shared, so changing it affects every polling slide instance at once.
    ''' </summary>
    Public Shared UseExcel As Boolean = True

#Region "Declarations"

    ''' <summary>
    ''' Set by PopulateSlide or LoadSlide; most properties dereference it directly and fail if
    ''' neither has run.
    ''' </summary>
    Protected _slide As PowerPoint.Slide
    ''' <summary>
    ''' Declared WithEvents so Handles clauses in this class can subscribe to the question's events;
    ''' LoadSlide fills it with the first question parsed from the slide's TPQuestionXML tag.
    ''' </summary>
    Protected WithEvents _question As TTQuestion
    Protected _pollingShape As PowerPoint.Shape
    ''' <summary>
    ''' Filled by LoadSlide with one entry per recognised object shape; UpdateSlide and
    ''' HasSlideObject walk it in insertion order.
    ''' </summary>
    Protected _slideObjects As New List(Of iTPSlideObject)
    Protected _lastSelection As LastSelection
    Protected _chart As ITPChart
    Protected _numberFormat As TTTPSettings.DataValueFormat
    Protected _labelFormat As TTTPSettings.LabelFormat
    ''' <summary>
    ''' True only while LoadSlide's body runs, so other code can tell loading apart from user edits.
    ''' </summary>
    Protected isLoading As Boolean = False
    Protected _animations As New ArrayList()
    Protected _ignoreAnimationIndex As Integer
    Protected _2003BuildIndex As Integer
    Protected _isTogglingChartValue As Boolean = False
    ''' <summary>
    ''' Stays Nothing when the slide has no Results tag or when TTResults.Load throws.
    ''' </summary>
    Protected _results As TTResults = Nothing

    Private WithEvents _tmrSlideShowNextSlide As Windows.Forms.Timer
    Private WithEvents _tmrStartPolling As Windows.Forms.Timer
    Private _lastClickIndex As Integer = 0

    Public Event PollingClosed As ITPSlide.PollingClosedEventHandler Implements ITPSlide.PollingClosed
    Public Event PollingOpened As ITPSlide.PollingOpenedEventHandler Implements ITPSlide.PollingOpened
    Private _IsPolling As Boolean = False
    ''' <summary>
    ''' Plain backing-field property; setting it raises neither PollingOpened nor PollingClosed.
    ''' </summary>
    Public Property IsPolling As Boolean
        Get
            Return Me._IsPolling
        End Get
        Set(value As Boolean)
            Me._IsPolling = value
        End Set
    End Property

    Private _startCountdown As Boolean = False

#End Region

    Public MustOverride ReadOnly Property SlideType As ITPSlide.TPSlideType Implements ITPSlide.SlideType

    Public MustOverride ReadOnly Property Name As String Implements ITPSlide.Name

    Public Overridable ReadOnly Property SupportsCorrectAnswerIndicator As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property SupportsStats As Boolean
        Get
            Return False
        End Get
    End Property

#Region "Properties"

    Public Overridable ReadOnly Property SupportsObjects As Boolean
        Get
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Yields None without a chart, Graph when the chart reports IsGraph, and Basic otherwise.
    ''' </summary>
    Public ReadOnly Property ChartProvider As ITPSlide.TPChartProvider Implements ITPSlide.ChartProvider
        Get
            Dim provider As ITPSlide.TPChartProvider = ITPSlide.TPChartProvider.None
            If _chart IsNot Nothing Then
                If _chart.IsGraph Then
                    provider = ITPSlide.TPChartProvider.Graph
                Else
                    provider = ITPSlide.TPChartProvider.Basic
                End If
            End If

            Return provider
        End Get
    End Property

    ''' <summary>
    ''' The display slide type is what the slide actually shows.  Explicit slides may not show their slide type.
    ''' </summary>
    Public Overridable ReadOnly Property DisplaySlideType As ITPSlide.TPSlideType Implements ITPSlide.DisplaySlideType
        Get
            Return SlideType
        End Get
    End Property

    ''' <summary>
    ''' The setter saves only when the GUID actually changes, so assigning the same value causes no
    ''' extra SaveSlide write.
    ''' </summary>
    Public Property SlideGUID As Guid Implements ITPSlide.SlideGUID
        Get
            Return _question.GUID
        End Get
        Set(value As Guid)
            If _question.GUID <> value Then
                _question.GUID = value
                SaveSlide()
            End If

        End Set
    End Property

    Public ReadOnly Property NumberFormat As TTTPSettings.DataValueFormat
        Get
            Return _numberFormat
        End Get
    End Property

    Public ReadOnly Property Question As TTQuestion Implements ITPResultSlide.Question
        Get
            Return _question
        End Get
    End Property
    ''' <summary>
    ''' Gets the PowerPoint Slide
    ''' </summary>
    Public ReadOnly Property PowerPointSlide As PowerPoint.Slide Implements ITPSlide.PowerPointSlide, ITPResultSlide.PowerPointSlide
        Get
            Return _slide
        End Get
    End Property

    ''' <summary>
    ''' Gets the title text to show the user
    ''' </summary>
    Public ReadOnly Property DisplayTitle As String
        Get
            ' Prefixes the slide index and flattens vertical tabs, tabs and line breaks into
            ' spaces. CRLF is replaced before lone CR and LF, so a CRLF pair becomes one space;
            ' for example, slide 3 with "Pick one" CRLF "now" becomes "3 Pick one now".
            Return _slide.SlideIndex & " " & _slide.Shapes("TPQuestion").TextFrame.TextRange.Text.Replace(Chr(11), " ").Replace(Chr(9), " ").Replace(Chr(13) & Chr(10), " ").Replace(Chr(13), " ").Replace(Chr(10), " ")
        End Get
    End Property

    ''' <summary>
    ''' True when the TPAnswers text box no longer matches the question's answers, either in
    ''' paragraph count or in the text of any paragraph; false when the slide, shape or question is
    ''' missing.
    ''' </summary>
    Public ReadOnly Property AnswersNeedUpdated As Boolean
        Get
            If _slide IsNot Nothing Then
                Dim shp As PowerPoint.Shape = Common.GetShape(_slide, "TPAnswers")
                If shp IsNot Nothing AndAlso _question IsNot Nothing Then
                    Dim mc As MultiChoiceQuestion = _question

                    ' Paragraphs(-1, -1) returns the whole range, so Count is the number of
                    ' paragraphs; a count mismatch short-circuits before any text compare.
                    If mc.AnswerCount <> (shp.TextFrame.TextRange.Paragraphs(-1, -1).Count) Then
                        Return True
                    Else
                        For i As Integer = 1 To shp.TextFrame.TextRange.Paragraphs(-1, -1).Count
                            ' Paragraph marks are stripped before comparing. Paragraphs are
                            ' 1-based while Answers is 0-based, hence the i - 1.
                            If shp.TextFrame.TextRange.Paragraphs(i, -1).Text.Replace(Chr(13), "").Replace(vbCrLf, "") <> mc.Answers(i - 1).Text Then
                                Return True
                            End If
                        Next
                    End If

                End If
            End If

            Return False
        End Get
    End Property

    Public ReadOnly Property ChartType As ITPChart.TpChartType Implements ITPSlide.ChartType
        Get
            If _chart Is Nothing Then Return ITPChart.TpChartType.NONE

            Return _chart.ChartType
        End Get
    End Property

    Public ReadOnly Property Chart As ITPChart
        Get
            Return _chart
        End Get
    End Property

    Public ReadOnly Property IsNonPollingSlide As Boolean Implements ITPSlide.IsNonPollingSlide
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsResultSlide As Boolean Implements ITPSlide.IsResultSlide
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property IsChartSlide As Boolean Implements ITPSlide.IsChartSlide
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsInformationSlide As Boolean Implements ITPSlide.IsInformationSlide
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsLeaderBoardSlide As Boolean Implements ITPSlide.IsLeaderBoardSlide
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' A slide index of 0, or any exception while reading it, makes the slide invalid; for example,
    ''' when the slide COM object can no longer be used.
    ''' </summary>
    Public Overridable ReadOnly Property IsValid As Boolean Implements ITPSlide.IsValid
        Get
            Try
                If _slide.SlideIndex = 0 Then
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Get
    End Property


    Public ReadOnly Property IsPollingSlide As Boolean Implements ITPSlide.IsPollingSlide
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property IsQuestionSlide As Boolean Implements ITPSlide.IsQuestionSlide
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property Bullets As String() Implements ITPResultSlide.Bullets
        Get
            Return TPChart.GetChartBullets(_slide)
        End Get
    End Property

    Public Overridable ReadOnly Property HasResults As Boolean Implements ITPSlide.HasResults
        Get
            ' Only the exact tag value "True" counts; a missing tag reads as an empty string and
            ' gives False.
            If _slide IsNot Nothing AndAlso _slide.Tags("HasResults") = "True" Then Return True

            Return False
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean
        Get
            ' Upper-cases both sides, so "true", "TRUE" and "True" all mark the slide read-only.
            If _slide.Tags("IsReadOnly") <> "" AndAlso _slide.Tags("IsReadOnly").ToUpper = "True".ToUpper Then
                Return True
            End If

            Return False
        End Get
    End Property

    Public ReadOnly Property HasBranching As Boolean
        Get
            ' Any non-empty Branches tag counts as branching; its content is not inspected.
            If _slide.Tags("Branches") <> "" Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Linear scan that stops at the first object of the requested type; an empty list gives False.
    ''' </summary>
    Public ReadOnly Property HasSlideObject(ByVal iObject As iTPSlideObject.TpSlideObjectType) As Boolean
        Get
            Dim returnValue As Boolean = False

            For x As Integer = 0 To _slideObjects.Count - 1
                If _slideObjects(x).SlideObjectType = iObject Then
                    returnValue = True
                    Exit For
                End If
            Next

            Return returnValue
        End Get
    End Property


    Public ReadOnly Property PagedResults As PagedResultsSlide
        Get
            ' Only a PagedResultsSlide instance returns itself; every other subclass gets Nothing.
            If TypeOf Me Is PagedResultsSlide Then
                Return DirectCast(Me, PagedResultsSlide)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the x, y width and height of the slides objects
    ''' </summary>
    Public ReadOnly Property DefaultPosition As System.Drawing.RectangleF Implements ITPResultSlide.DefaultPosition
        Get
            ' Worked example for a 720 x 540 slide: x = CInt(355) = 355, width = 360, height =
            ' 405, and y starts at 162. Only y is then replaced below.
            Dim x, y, width, height As Integer

            x = CInt(Common.PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - 5)
            width = CInt(Common.PPApp.ActivePresentation.PageSetup.SlideWidth / 2)
            height = CInt(Common.PPApp.ActivePresentation.PageSetup.SlideHeight * 0.75)
            y = CInt(Common.PPApp.ActivePresentation.PageSetup.SlideHeight * 0.3)

            Select Case SlideType
                ' Short answer and numeric slides align to the TPResults shape, falling back to
                ' 126 when it is missing; every other type aligns to TPAnswers, falling back to 0.
                ' The Single Top value is converted to Integer on assignment.
                Case ITPSlide.TPSlideType.ShortAnswerSlide, ITPSlide.TPSlideType.NumericSlide
                    Try
                        y = _slide.Shapes("TPResults").Top
                    Catch ex As Exception
                        y = 126
                    End Try
                Case Else
                    Try
                        y = _slide.Shapes("TPAnswers").Top
                    Catch ex As Exception
                        y = 0
                    End Try
            End Select

            Return New Drawing.RectangleF(x, y, width, height)
        End Get
    End Property


    Public ReadOnly Property NeedsConverted As Boolean Implements ITPSlide.NeedsConverted
        Get
            Dim shp As PowerPoint.Shape = Common.GetShape(_slide, "TPPolling")
            ' A missing or hidden TPPolling shape means the slide is still in the older layout and
            ' needs converting.
            If shp Is Nothing OrElse (shp.Visible = MsoTriState.msoFalse) Then
                Return True
            End If
            Return False
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Assumes the first shape is the question placeholder. It renames that shape TPQuestion so
    ''' that DisplayTitle and later name lookups find it, then fills it from `_question`, which must
    ''' already be set. SaveSlide persists the result.
    ''' </summary>
    Public Overridable Sub PopulateSlide(ByRef slide As PowerPoint.Slide) Implements ITPSlide.PopulateSlide
        _slide = slide
        Dim shp As PowerPoint.Shape = slide.Shapes(1)
        shp.Name = "TPQuestion"
        PPSetShapeTitle(shp, My.Resources.AccessibilityText.QuestionText)
        shp.TextFrame.TextRange.Text = _question.Text
        SaveSlide()
    End Sub

    ''' <summary>
    ''' Reapplies the add-in's shapes to a slide that LoadSlide has already read: it re-adds the
    ''' polling object, drops any countdown trigger, regenerates the grid, converts an existing
    ''' chart into an image chart, and re-attaches the slide objects to their existing shapes.
    ''' </summary>
    Friend Sub UpdateSlide()
        Dim polling As New TPPolling()
        Dim shp As PowerPoint.Shape
        Dim chartShape As PowerPoint.Shape

        polling.AddObject(_question, Me)

        shp = Common.GetShape(_slide, "TPCountdownTrigger")
        If shp IsNot Nothing Then
            shp.Delete()
        End If

        shp = Common.GetShape(_slide, "TPGrid")
        If shp IsNot Nothing Then
            ' CType from the tag string to the enum goes through the enum's underlying integer, so
            ' the Type tag is expected to hold the numeric value.
            Dim gridType As TpGridType = CType(shp.Tags("Type"), TpGridType)
            ' All three listed grid types make the same AddGrid call; any other Type value adds no
            ' grid, yet the old shape is still deleted below.
            Select Case gridType
                Case TpGridType.RESPONSE_GRID
                    AddGrid(SlideType, gridType)
                Case TpGridType.NON_RESPONSE_GRID
                    AddGrid(SlideType, gridType)
                Case TpGridType.RESPONSE_TABLE
                    AddGrid(SlideType, gridType)
            End Select
            ' The old grid shape is deleted only after AddGrid has run.
            shp.Delete()
        End If

        chartShape = Common.GetShape(_slide, "TPChart")
        If chartShape IsNot Nothing Then
            ' Word cloud V2 slides use their own conversion; every other chart goes through the
            ' variable custom image conversion, and the result replaces `_chart`.
            If SlideType = ITPSlide.TPSlideType.WordCloudSlideV2 Then
                _chart = TPWordCloudChart.ConvertToImageChart(Me, chartShape)
            Else
                _chart = VariableCustomImageChart.ConvertToImageChart(Me, chartShape)
            End If
        End If

        ' Each element is cast to TPSlideObject by the loop variable. Correct answer indicators
        ' are deliberately left untouched here.
        For Each slideObject As TPSlideObject In _slideObjects
            Select Case slideObject.SlideObjectType
                Case iTPSlideObject.TpSlideObjectType.CORRECT_ANSWER_INDICATOR

                Case iTPSlideObject.TpSlideObjectType.COUNTDOWN_TIMER
                    slideObject.ReinsertObject(Common.GetShape(PowerPointSlide, "TPCountdown"), _question, Me)
                Case iTPSlideObject.TpSlideObjectType.Stats
                    Dim stats As TPStats = DirectCast(slideObject, TPStats)
                    ' The stats shape is found by a name built from the "TPStat_" prefix plus the
                    ' object's StatsType.
                    stats.ReinsertObject(Common.GetShape(PowerPointSlide, "TPStat_" & stats.StatsType), _question, Me)
                Case iTPSlideObject.TpSlideObjectType.RESPONSE_COUNTER
                    slideObject.ReinsertObject(Common.GetShape(PowerPointSlide, "TPResponseCounter"), _question, Me)
                Case iTPSlideObject.TpSlideObjectType.Prompt
                    ' Prompts are not reinserted; instead they get an appear animation on their
                    ' existing TPPrompt shape.
                    AddAppearAnimation(slideObject, Common.GetShape(PowerPointSlide, "TPPrompt"), False)
            End Select
        Next
    End Sub

    Public Overridable Sub LoadSlide(ByRef slide As PowerPoint.Slide) Implements ITPSlide.LoadSlide
        Dim session As TTSession
        Dim questionXml As String
        Dim stream As MemoryStream
        Dim caiType As TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType
        Dim promptType As TPPrompts.TpPromptType
        Dim statsType As TPStats.TpStatsType
        Dim counterType As TPResponseCounter.TpResponseCounterType
        Dim hasCountdown As Boolean = False

        ' Sets `_slide` before anything else, so that the property reads further down work on this
        ' slide.
        isLoading = True
        _slide = slide

        ' The question XML is stored in a tag, encoded as UTF-8 into a stream, and loaded as a
        ' one-question list; only the question at index 0 is kept.
        session = New TTSession(TTSessionType.QuestionList)
        questionXml = slide.Tags("TPQuestionXML")
        stream = New MemoryStream(Encoding.UTF8.GetBytes(questionXml))
        session.LoadQuestionList(stream, Nothing, True)
        _question = session.Question(0)

        ' A results tag that fails to load is silently ignored, leaving `_results` as Nothing.
        If _slide.Tags("Results") <> "" Then
            Try
                _results = TTResults.Load(_slide.Tags("Results"))
            Catch ex As Exception
            End Try
        End If

        ' A missing tag reads as an empty string, so only a "true" value in any letter case marks
        ' the question read-only.
        If _slide.Tags("IsReadOnly").ToUpper = "TRUE" Then
            _question.IsReadOnly = True
        End If

        ' Shapes are 1-based. Each shape is matched by the first branch whose name and tag test
        ' passes, and shapes that match no branch are skipped.
        For i As Integer = 1 To slide.Shapes.Count
            If slide.Shapes(i).Name = "TPChart" Then
                LoadChart(slide.Shapes(i))
            ElseIf slide.Shapes(i).Name = "TPCountdown" AndAlso slide.Shapes(i).Tags("Type") <> "" Then
                hasCountdown = True
                Dim timer As TPCountdownTimer = TPCountdownTimer.LoadCountdownTimer(slide.Shapes(i))
                If timer IsNot Nothing Then
                    _slideObjects.Add(timer)
                End If
            ElseIf slide.Shapes(i).Name.StartsWith("CAI") AndAlso slide.Shapes(i).Tags("IsCAI") = "True" Then
                If slide.Shapes(i).Tags("Type") <> "" Then
                    ' Enum.Parse accepts either a member name or a numeric string; the parsed type
                    ' picks which indicator class is added, and any unlisted type adds nothing.
                    caiType = CType([Enum].Parse(GetType(TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType), slide.Shapes(i).Tags("Type")), TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType)
                    Select Case caiType
                        Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.Rectangle
                            _slideObjects.Add(New TPRectangle())
                        Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.Checkmark
                            _slideObjects.Add(New TPCheckmark())
                        Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.Smiley
                            _slideObjects.Add(New TPSmiley())
                        Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.Star
                            _slideObjects.Add(New TPStar())
                        Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.Arrow
                            _slideObjects.Add(New TPArrow())
                        Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.BLINKING_RECTANGLE
                            _slideObjects.Add(New TPBlinkingRectangle())
                        Case TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.Custom
                            _slideObjects.Add(New TPCustom())
                    End Select
                End If
            ElseIf slide.Shapes(i).Name = "TPPrompt" Then
                If slide.Shapes(i).Tags("Type") <> "" Then
                    ' Same pattern as the indicators: the Type tag chooses one of four prompt
                    ' classes.
                    promptType = CType([Enum].Parse(GetType(TPPrompts.TpPromptType), slide.Shapes(i).Tags("Type")), TPPrompts.TpPromptType)
                    Select Case promptType
                        Case TPPrompts.TpPromptType.Bevel
                            _slideObjects.Add(New TPPromptBevel())
                        Case TPPrompts.TpPromptType.Explosion
                            _slideObjects.Add(New TPPromptExplosion())
                        Case TPPrompts.TpPromptType.Marquis
                            _slideObjects.Add(New TPPromptMarquis())
                        Case TPPrompts.TpPromptType.Speech
                            _slideObjects.Add(New TPPromptSpeech())
                    End Select
                End If
            ElseIf slide.Shapes(i).Name.StartsWith("TPStat") Then
                If slide.Shapes(i).Tags("Type") <> "" Then
                    statsType = CType([Enum].Parse(GetType(TPStats.TpStatsType), slide.Shapes(i).Tags("Type")), TPStats.TpStatsType)
                    Select Case statsType
                        Case TPStats.TpStatsType.Mean
                            _slideObjects.Add(New TPStatsMean())
                        Case TPStats.TpStatsType.Median
                            _slideObjects.Add(New TPStatsMedian())
                        Case TPStats.TpStatsType.STANDARD_DEVIATION
                            _slideObjects.Add(New TPStatsStandardDeviation())
                        Case TPStats.TpStatsType.Variance
                            _slideObjects.Add(New TPStatsVariance())
                    End Select
                End If
            ElseIf slide.Shapes(i).Name = "TPResponseCounter" AndAlso slide.Shapes(i).Tags("Type") <> "" Then
                counterType = CType([Enum].Parse(GetType(TPResponseCounter.TpResponseCounterType), slide.Shapes(i).Tags("Type")), TPResponseCounter.TpResponseCounterType)
                ' Only the Oval counter type creates an object; other parsed counter types are
                ' ignored.
                If counterType = TPResponseCounter.TpResponseCounterType.Oval Then
                    _slideObjects.Add(New TPResponseCounterOval())
                End If
            End If
        Next

        ' A countdown trigger left without a typed countdown shape is removed, so no trigger is
        ' left behind without its timer.
        If Not hasCountdown Then
            Dim trigger As PowerPoint.Shape = Common.GetShape(_slide, "TPCountdownTrigger")
            If trigger IsNot Nothing Then
                trigger.Delete()
            End If
        End If

        ' LiveCharting defaults to "False" unless the tag is exactly "True"; the two settings
        ' below default to "True" unless their tag is exactly "False".
        If _slide.Tags("LiveCharting") = "True" Then
            _question.TTProperty("LiveCharting") = "True"
        Else
            _question.TTProperty("LiveCharting") = "False"
        End If

        If _slide.Tags("AutoOpenPoll") = "False" Then
            _question.TTProperty("AutoOpenPoll") = "False"
        Else
            _question.TTProperty("AutoOpenPoll") = "True"
        End If

        If _slide.Tags("AutoFormatChart") = "False" Then
            _question.TTProperty("AutoFormatChart") = "False"
        Else
            _question.TTProperty("AutoFormatChart") = "True"
        End If

        ' Reached only when loading completes; an exception earlier in the method leaves the flag
        ' set.
        isLoading = False
    End Sub
End Class
