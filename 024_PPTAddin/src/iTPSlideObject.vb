Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports TTUtils
Imports TurningControls
Imports Lorvonia.TTSessionLibrary
''' <summary>
''' AddObject and AddAnimation take a TPPollingSlide, while FormatObject takes a plain PowerPoint
''' Slide.
''' </summary>
Public Interface iTPSlideObject

    ''' <summary>
    '''Common values for Slide Object Types, based on payload type
    ''' </summary>
    ''' <remarks></remarks>
    Enum TpSlideObjectType As Long
        ''' <summary>
        ''' Numbers are explicit and skip 3 and 8, so each number always stands for the same object
        ''' type.
        ''' </summary>
        RESPONSE_GRID = 1
        COUNTDOWN_TIMER = 2
        PROMPT = 4
        RESPONSE_COUNTER = 5
        CORRECT_ANSWER_INDICATOR = 6
        STATS = 7
        HOTSPOT_IMAGE = 9
        HOTSPOT_INDICATOR = 10
        ''' <summary>
        ''' FUSION_CHARTS and POLLING sit far above the small payload-based values, so they cannot
        ''' collide with them.
        ''' </summary>
        FUSION_CHARTS = 100
        POLLING = 1000
    End Enum


    ReadOnly Property SlideObjectType As TpSlideObjectType

    'adds the chart object to a slide
    Sub AddObject(ByVal question As TTQuestion, ByRef slide As TPPollingSlide)

    'runs any formating needed by the object
    Sub FormatObject(ByRef slide As Slide, slideType As ITPSlide.TPSlideType)

    'runs any clicks needed
    Sub AddAnimation(ByRef slide As TPPollingSlide, ByRef slideShape As Shape, ByVal triggerWithPrevious As Boolean)

    'sets special effect
    Sub PositionAnimationEffect(ByRef Slide As TPPollingSlide, ByVal myEffect As Effect)


End Interface
