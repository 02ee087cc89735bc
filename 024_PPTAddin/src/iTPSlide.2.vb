' Contract for an add-in wrapper around a PowerPoint Slide. The wrapper identifies the slide by
' GUID and by type, and classifies it through Boolean flags. It builds the slide up with a chart,
' a correct-answer indicator, a countdown timer, prompts, stats, a response counter and grids. It
' also reacts to editor, slide-show and polling events. Responses and feedback arrive keyed by
' device ID, and the PollingOpened and PollingClosed events signal polling state to subscribers.
Imports System.Collections.Generic
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports PPTAddin.TPStats
Imports Lorvonia.TTSessionLibrary
Public Interface ITPSlide

    ''' <summary>
    ''' Says which kind of chart implementation backs the slide; None means there is no chart
    ''' provider.
    ''' </summary>
    Enum TPChartProvider
        None
        Graph
        Basic
    End Enum

    ''' <summary>
    ''' Common values for Slide Types across different interfaces
    ''' </summary>
    ''' <remarks></remarks>
    Enum TPSlideType As Long
        PowerPointSlide = 0
        MultiChoiceSlide = 101
        ShortAnswerSlide = 102
        NumericSlide = 103
        EssaySlide = 104
        M2MSlide = 105
        TrueFalse = 106
        WordCloudSlideV2 = 109
        HotSpot = 110
        WagerSlide = 301
        RankingDataSlide = 302
        GroupAssignmentSlide = 401
        TeamAssignmentSlide = 402
        PriorityRankingSlide = 403
        DemographicComparisonSlide = 1002
        ComparativeLinkSlide = 1003
        RankingChartSlide = 1004
        MultiChoiceResultSlide = 1005
        WordCloudSlide = 1050
        TeamLeaderboardSlide = 1101
        ParticipantLeaderboardSlide = 1102
        TeamMVPSlide = 1103
        FastestResponderSlide = 1104
        RacingSlide = 1201
        TeamWinnerSlide = 1202
        RFChannelSlide = 2001
        ResponseWareSlide = 2002
    End Enum

#Region "Properties"
    ''' <summary>
    ''' GUID tag added to PPT Slides on creation and carried throughout slides lifetime
    ''' </summary>
    Property SlideGUID As Guid 'used to help match up slides betwen PPT and the Question Library

    ''' <summary>
    ''' The slide's actual type. DisplaySlideType may report a different, masked type for the same
    ''' slide.
    ''' </summary>
    ReadOnly Property SlideType As TPSlideType
    ReadOnly Property PowerPointSlide As Slide
    ReadOnly Property Name As String
    ''' <summary>
    ''' Shows the Slide Type - generally masks the 2013 Live Survey and the old Other Types
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property DisplaySlideType As TPSlideType
    ''' <summary>
    ''' Uses the ITPChart enum, so a slide and its chart implementation share one set of chart type
    ''' values.
    ''' </summary>
    ReadOnly Property ChartType As ITPChart.TpChartType

    ''' <summary>
    ''' These classification flags are independent properties. The interface sets no rule about
    ''' which combinations may be true together.
    ''' </summary>
    ReadOnly Property IsNonPollingSlide As Boolean
    ReadOnly Property IsInformationSlide As Boolean
    ReadOnly Property IsLeaderBoardSlide As Boolean
    ReadOnly Property IsPollingSlide As Boolean
    ReadOnly Property IsQuestionSlide As Boolean
    ReadOnly Property IsValid As Boolean
    ReadOnly Property NeedsConverted As Boolean
    ReadOnly Property IsChartSlide As Boolean
    ReadOnly Property IsResultSlide As Boolean
    ReadOnly Property HasResults As Boolean
#End Region

    ''' <summary>
    ''' Listeners can subscribe to these; when they are raised is left to each implementation.
    ''' </summary>
    Event PollingOpened()
    Event PollingClosed()

#Region "Loading"
    ''' <summary>
    ''' Both take the PowerPoint slide ByRef, so an implementation may replace the caller's
    ''' reference.
    ''' </summary>
    Sub PopulateSlide(ByRef oSlide As Slide)
    Sub LoadSlide(ByRef oSlide As Slide)

#End Region

#Region "Slide Functionality"
    Sub ResetSlide()
    Sub SaveSlide()
    Sub ValidateSlide()
    ''' <summary>
    ''' The setting name and value are both strings, so parsing and validating the value is left to
    ''' the implementation.
    ''' </summary>
    Sub ApplySetting(Setting As String, Value As String)

    ''' <summary>
    ''' Takes the slide type, a chart type from ITPChart and a new-slide flag, the same kinds of
    ''' values ITPChart.AddChart receives.
    ''' </summary>
    Sub AddChart(iTPSlideType As TPSlideType, iChartType As ITPChart.TpChartType,
                 bNewSlide As Boolean)

    Sub AddCorrectAnswerIndicator(iTPSlideType As TPSlideType,
                                  iTPCAIType As TPCorrectAnswerIndicator.
                                      TpCorrectAnswerIndicatorType)

    ''' <summary>
    ''' Unlike the other Add methods, this one returns the TPCountdownTimer, so the caller can keep
    ''' working with the timer.
    ''' </summary>
    Function AddCountdownTimer(iTPSlideType As TPSlideType,
                               iTPCountdownType As TPCountdownTimer.TpCountdownType) _
        As TPCountdownTimer

    Sub AddPrompt(iTPSlideType As TPSlideType, iTPPromptType As TPPrompts.TpPromptType)
    Sub AddStat(iTPSlideType As TPSlideType, iTPStatsType As TPStats.TpStatsType)
    Sub AddResponseCounter(iTPSlideType As TPSlideType, iTPResponseCounter As TPResponseCounter.TpResponseCounterType)
    Sub AddGrid(iTPSlideType As TPSlideType, iTPGridType As TPPollingSlide.TpGridType)
    Sub Convert2008Slide(ByRef oSlide As Slide)
    ReadOnly Property ChartProvider As TPChartProvider
#End Region

#Region "Slide Events"
    ''' <summary>
    ''' These slide-show hooks take no arguments, so an implementation must work from its own stored
    ''' slide.
    ''' </summary>
    Sub HandleSlideOpen()
    Sub HandleSlideClose()
    Sub HandleSlideShowNextSlide()


    ''' <summary>
    ''' Handles Next Animation within a slide
    ''' </summary>
    Sub HandleNextAnimation()

    ''' <summary>
    ''' Handles Previouse Animation within a slide
    ''' </summary>
    Sub HandlePreviousAnimation()

    ''' <summary>
    ''' Handles the selection change
    ''' </summary>
    Sub HandleWindowSelectionChanged(ByRef Sel As Selection)

    ''' <summary>
    ''' Cancel is ByRef, so the handler can suppress PowerPoint's default right-click behaviour by
    ''' setting it to True.
    ''' </summary>
    Sub HandleWindowBeforeRightClick(Sel As Selection, ByRef Cancel As Boolean)

#End Region

#Region "Polling Functionality"

    ''' <summary>
    ''' Each call carries a device ID and a raw response or feedback string; any parsing is up to
    ''' the implementation.
    ''' </summary>
    Sub HandleResponse(sDeviceID As String, sResponse As String)
    Sub HandleFeedback(sDeviceID As String, sFeedback As String)


#End Region

#Region "Slide Objects Functionality"
    ''' <summary>
    ''' Returns every slide object of the requested type as a list, which may hold more than one
    ''' entry.
    ''' </summary>
    Function GetSlideObject(iObject As iTPSlideObject.TpSlideObjectType) As List(Of iTPSlideObject)
#End Region

#Region "Slide Events Responses"
    Sub HandleColorSchemeChanged()
#End Region

End Interface
