' Declares the application's settings contract by combining the polling controller, response grid
' and chart settings contracts with the program's own preferences. On top of those it covers
' display toggles, defaults for new questions, presentation card button mappings, how scores and
' fastest responders are shown, shortcut key strings and saving form locations. Nested enums fix
' the allowed choices for several properties, and two events let listeners react to changes.
Imports TTPollingController
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTResponseSources
Imports TTChart

''' <summary>
''' An implementer must provide every member of the three inherited contracts as well as the members
''' declared below.
''' </summary>
Public Interface iTTTPAWSettings
    Inherits ITTControllerSettings

    Inherits TTResponseGrids.iTTGridSettings
    Inherits ITTChartSettings

    Event ShortcutKeyChanged()
    ''' <summary>
    ''' Reports a change as a property name paired with a string value.
    ''' </summary>
    Event PW_PropertyChanged(PropertyName As String, PropertyValue As String)
    Function EXECPATH() As String
    Property AutoSaveSessions As Boolean
    Property DisplayConnectionInfo As Boolean
    Property ShowBarExpanded As Boolean
    Property IncludeScreenshots As Boolean
    Property ShowStatusItem As Boolean
    Property ShowBalloonTip As Boolean

    Property DefaultQuestionFont As Font
    Property DefaultAnswerFont As Font

    Property DefaultAnswersCount As Integer  'MC
    Property DefaultResponseLimit As Integer 'SA
    Property DefaultAllowDuplicates As Boolean 'SA

    Property DefaultCountdownTime As Integer 'Timer
    Property DefaultCorrectPointValue As Double
    Property DefaultIncorrectPointValue As Double

    Property DisplayChartMenu As Boolean

    Property PresentationCardPairedDeviceId As String
    ''' <summary>
    ''' The three slots share one option type, so any option can be assigned to any slot.
    ''' </summary>
    Property PresentationCardProg1 As Settings.TPPresentationCardProgOptions
    Property PresentationCardProg2 As Settings.TPPresentationCardProgOptions
    Property PresentationCardProg3 As Settings.TPPresentationCardProgOptions

    ''' <summary>
    ''' Chooses among TABLE, CHART and WORDCLOUD, defined just below.
    ''' </summary>
    Property DefaultResultsDisplay As TTResultsDisplay

    Enum TTResultsDisplay
        TABLE
        CHART
        WORDCLOUD
    End Enum
    Enum TTFontFamilies
        Arial
        ArialBlack
        Calibri
        ComicSansMS
        CourierNew
        Georgia
        Gulim
        Impact
        LucidaConsole
        LucidaSansUnicode
        MSPGothic
        MSPMincho
        MSSansSerif
        Palatino
        Tahoma
        TimesNewRoman
        TrebuchetMS
        Verdana
    End Enum

    Property AllowMessaging As Boolean
    Property DisplayCorrectRespondersOnly As Boolean
    Property ParticipantInfo_FastestResponders As TTParticipantInfo
    Property ParticipantCount_FastestResponders As Integer
    ''' <summary>
    ''' Explicit values fix each member's underlying integer, so conversions to and from Integer
    ''' stay the same if the members are reordered.
    ''' </summary>
    Enum TTParticipantInfo
        NAME = 0
        DEVICE_ID = 1
        USER_ID = 2
    End Enum
    ''' <summary>
    ''' Shared by participant and team score settings, so both offer the same two choices.
    ''' </summary>
    Enum TTScoreCalculation
        SESSION = 0
        LAST_QUESTION = 1
    End Enum

    Property ParticipantInfo_ParticipantScores As TTParticipantInfo
    Property ParticipantCount_ParticipantScores As Integer
    Property ScoreCalculation_ParticipantScores As TTScoreCalculation

    Property TeamDisplayCount As Integer
    Property IncludeTeamPointsLessThanOne As Boolean
    Property ScoreCalculation_TeamScores As TTScoreCalculation

    ' Other
    Property IncludeNonResponders As Boolean
    Property AcceptFirstResponseOnly As Boolean
    Property CountdownTimer As Boolean

    ''' <summary>
    ''' Held as a String rather than as TTFontFamilies, so any family name can be stored.
    ''' </summary>
    Property QuickPollFontFamily As String
    Property QuickPollFontSize As Integer

    Property ShowQuestionList As Boolean
    Property ShowPresentationWindow As Boolean
    ''' <summary>
    ''' Save and load are declared as a pair over a Form; where the location is kept is left to the
    ''' implementer.
    ''' </summary>
    Sub SaveFormLocation(oForm As Form)
    Sub LoadFormLocation(oForm As Form)

    Property BackupSessions As Boolean
    ''' <summary>
    ''' All shortcut keys are held as strings, and ShortcutKeyChanged is the event declared
    ''' alongside them.
    ''' </summary>
    Property ShortcutKey_RepollSlide As String
    Property ShortcutKey_ShowHideCountdownTimer As String
    Property ShortcutKey_PlayPauseCountdownTimer As String
    Property ShortcutKey_ShowHideResponseGrid As String
    Property ShortcutKey_ShowHideConnectionInfo As String
    Property ShortcutKey_ShowHideChart As String
    Property ShortcutKey_ShowHidePresentationWindow As String
    Property ShortcutKey_ShowHideShowbar As String
    Property ShortcutKey_StartStopPolling As String
    Property ShortcutKey_ToggleResponses As String
    Property shortcutKey_ToggleAttendance As String

    Sub DisplaySettings()
End Interface
