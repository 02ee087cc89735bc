''' <summary>
''' The string values, not the constant names, are what get matched on slides and shapes. Changing a
''' value means tags written under the old string are no longer found.
''' </summary>
Module PowerPointTags
    Public Const IsReadOnlyTag As String = "IsReadOnly"

    Public Const ReadOnlyShapeCountTag As String = "ReadOnlyShapeCount"
    Public Const ReadOnlyShapesTag As String = "ReadOnlyShapes"

    Public Const TPAnswersTag As String = "TPAnswers"
    Public Const TPQuestionTag As String = "TPQuestion"
    ''' <summary>
    ''' "TPResults" and the ResultsTag value "Results" are separate strings, not aliases. The reader
    ''' must use the same one the writer used.
    ''' </summary>
    Public Const TPResultsTag As String = "TPResults"

    Public Const TPChartTag As String = "TPChart"

    ''' <summary>
    ''' "CAI" and the IsCAITag value "IsCAI" are different tags.
    ''' </summary>
    Public Const CAITag As String = "CAI"
    Public Const TypeTag As String = "Type"
    ''' <summary>
    ''' The primary and secondary GUID tags are distinct names, so the two values are kept apart.
    ''' </summary>
    Public Const PrimaryGUIDTag As String = "PrimaryGUID"
    Public Const SecondaryGUIDTag As String = "SecondaryGUID"

    Public Const TPQuestionXMLTag As String = "TPQuestionXML"
    Public Const TPLeaderBoardTableTag As String = "TPLeaderBoardTable"

    Public Const NumberFormatTag As String = "NumberFormat"
    Public Const LabelFormatTag As String = "LabelFormat"
    Public Const NumResponsesTag As String = "NumResponses"
    Public Const PriorityRankingTag As String = "PriorityRanking"
    Public Const BulletTypeTag As String = "BulletType"
    Public Const KeywordsTag As String = "Keywords"
    Public Const BranchesTag As String = "Branches"
    Public Const ResultsTag As String = "Results"
    Public Const ChartTypeTag As String = "ChartType"
    Public Const ChartDimensionsTag As String = "ChartDimensions"
    Public Const ChartFormatTag As String = "ChartFormat"

    ''' <summary>
    ''' These untagged-prefix names differ from TPCountdownTag, TPCountdownSecondsTag and
    ''' TPCountdownSoundTag. Each pair is two separate tags.
    ''' </summary>
    Public Const CountdownTag As String = "Countdown"
    Public Const CountdownSecondsTag As String = "CountdownSeconds"
    Public Const CountdownSoundTag As String = "CountdownSound"
    Public Const ResponseGridTag As String = "ResponseGrid"
    Public Const NonResponseGridTag As String = "NonResponseGrid"

    ''' <summary>
    ''' These match Boolean.ToString output ("True"/"False"), so a Boolean written with ToString
    ''' compares equal to them.
    ''' </summary>
    Public Const TrueTag As String = "True"
    Public Const FalseTag As String = "False"

    Public Const TPHiddenSlideTag As String = "TPHiddenSlide"
    'Slide
    Public Const SlideGUIDTag As String = "SlideGUID"
    Public Const SlideTypeTag As String = "SlideType"
    ''' <summary>
    ''' The value is "TPWordCloud" even though the constant name lacks the TP prefix.
    ''' </summary>
    Public Const WordCloudTag As String = "TPWordCloud"

    ''' <summary>
    ''' GridTag holds "GridType", while TPGridTag holds "TPGrid". They are different tags.
    ''' </summary>
    Public Const GridTag As String = "GridType"

    Public Const TPEditChartTag As String = "TPEditChart"
    'Fusion Charts
    Public Const LiveChartingTag As String = "LiveCharting"
    Public Const AutoOpenPollTag As String = "AutoOpenPoll"
    Public Const AutoFormatChartTag As String = "AutoFormatChart"
    Public Const AutoAdvanceSlideTag As String = "AutoAdvanceSlide" 'Added as part of the TP Slide Object conversion.  This data point is no longer used but remained for posterity and for QTI exports
    Public Const IsCAITag As String = "IsCAI"
    Public Const IsStatTag As String = "IsStat"

    Public Const TPCountdownTriggerTag As String = "TPCountdownTrigger"

    ''' <summary>
    ''' Tells whether the result should display the zero based data or should the zeros be discarded
    ''' </summary>
    Public Const ZerobasedTag As String = "Zerobased"

    ''' <summary>
    ''' Tells whether default colors are enabled or custom colors
    ''' </summary>
    Public Const ColorTypeTag As String = "ColorType"

    ''' <summary>
    ''' Tells whether the other chart defined colors
    ''' </summary>
    Public Const DefinedColorsTag As String = "DefinedColors"

    ''' <summary>
    ''' Tells whether the custom colors
    ''' </summary>
    Public Const RGBColorsTag As String = "RGBColors"

    ''' <summary>
    ''' for false/true, multiple choice chart
    ''' </summary>
    ''' <remarks></remarks>
    Public Const TextColorTag As String = "TextColor"
    Public Const TPStartPollTag As String = "TPStartPoll"
    Public Const IsPictureSlideTag As String = "IsPictureSlide"
    Public Const TPCountdownSecondsTag As String = "TPCountdownSeconds"
    Public Const TPCountdownSoundTag As String = "TPCountdownSound"
    'Prompt
    Public Const TPKeywordsTag As String = "TPKeywords"
    Public Const TPEndPollTag As String = "TPEndPoll"
    Public Const TPGridTag As String = "TPGrid" 'GridType
    Public Const TPCountdownTag As String = "TPCountdown"

    Public Const TPResponseCounterTag As String = "TPResponseCounter" 'true, false etc

    Public Const TPPromptTag As String = "TPPrompt" 'prompttype

    Public Const TPStatTag As String = "TPStat" 'TpStatTypes

    Public Const TPStandardsTag As String = "TPStandards"

    Public Const TPPercentagesTag As String = "TPPercentages" 'true, false etc

    Public Const TPPollingTag As String = "TPPolling"

    ''' <summary>
    ''' These values start with "TW" even though the constants start with TP, so searches must use
    ''' the value.
    ''' </summary>
    Public Const TPHotSpotTag As String = "TWHotSpotShape"
    Public Const TPHotSpotImageTag As String = "TWHotSpotImageShape"

    ' Used to tag the textbox string resullts for result shapes on the hotspot result slide  - value is legaacy for backwards compatibility
    Public Const TPHotSpotResultsTag As String = "TWHotSpotResultShape"

    ' Used to tag the shape text, iTPHSI setname, value is legacy for backward compatibility 
    Public Const TPHotSpotIndicatorTag As String = "TWHSIShape_"

    ' Used to get the id of the current returning results
    Public Const TPResultsIndexTag As String = "TPResultsIndex"

    'Animations
    '<summary>
    'Tags the slide with an animation
    '</summary>
    Public Const AnimationTag As String = "Animation"
    'Used to tag the animation speed
    Public Const AnimationSpeedTag As String = "AnimationSpeed"
    Public Const AnimatedImageTag As String = "AnimatedImage"


    'stores version numbers at time of save
    Public Const TPVersionTag As String = "TPVersion"
    Public Const TPFullVersionTag As String = "TPFullVersion"
    Public Const PPTVersionTag As String = "PPTVersion"
    Public Const TPOSTag As String = "TPOS"
    ''' <summary>
    ''' This constant lacks the usual Tag suffix, but its value is used as a tag name like the rest.
    ''' </summary>
    Public Const TPLastSaveVersion As String = "TPLastSaveVersion"
    ''' <summary>
    ''' The value carries a TP prefix that the constant name does not.
    ''' </summary>
    Public Const PresentationGuidTag As String = "TPPresentationGuid"

    'Tracks for RF 
    Public Const WasPolledTag As String = "WasPolled"
    ''' <summary>
    ''' "HasResults" is a tag string. It is separate from the HasResults property on ITPSlide.
    ''' </summary>
    Public Const HasResultsTag As String = "HasResults"

End Module
