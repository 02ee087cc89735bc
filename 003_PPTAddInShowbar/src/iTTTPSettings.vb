' Defines the single settings contract for the presentation add-in. It merges the response-source,
' response-grid and chart settings interfaces with property-change notification. Besides plain
' typed properties, it declares three events: ApplyAll and PW_PropertyChanged pass a setting name
' and a value as strings, while ShortcutKeyChanged passes nothing. The nested enums give fixed
' numeric codes to rendering modes, countdown timer styles and prompt styles.
Imports System.Windows.Forms
Imports TTResponseGrids
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTResponseSources.Settings
Imports Lorvonia.TTSessionLibrary
Imports TTChart

''' <summary>
''' Because it inherits four interfaces, an implementation must also supply every member of
''' ITTResponseSourceSettings, iTTGridSettings and ITTChartSettings. An object of this type can
''' therefore be passed wherever any of those narrower settings types is expected.
''' </summary>
Public Interface iTTTPSettings
    Inherits Lorvonia.TTResponseSources.ITTResponseSourceSettings
    Inherits TTResponseGrids.iTTGridSettings
    Inherits TTChart.ITTChartSettings
    Inherits System.ComponentModel.INotifyPropertyChanged

    Event ApplyAll(ByVal Setting As String, ByVal Value As String)
    ''' <summary>
    ''' Has no arguments, so a handler cannot tell which shortcut changed and has to reread all the
    ''' ShortcutKey_ properties.
    ''' </summary>
    Event ShortcutKeyChanged()
    ''' <summary>
    ''' Unlike the inherited PropertyChanged event, which gives only a property name, this one also
    ''' passes the new value as a String.
    ''' </summary>
    Event PW_PropertyChanged(ByVal PropertyName As String, ByVal PropertyValue As String)

    Function EXECPATH() As String

    ''' <summary>
    ''' Takes the Form itself rather than coordinates, so this pair of members can serve any window.
    ''' </summary>
    Sub SaveFormLocation(oForm As Form)
    Sub LoadFormLocation(oForm As Form)
    Sub DisplaySettings()
    Sub DisplayHardwareSettings()
    Sub DisplayAbout()

    Sub LicenseCheck()
    Property AutoSaveSessions() As Boolean
    ReadOnly Property IsDebugMode() As Boolean

    ''' <summary>
    ''' Values are fixed at 0 to 2, so SLIDE_EXPORT is what a field of this enum holds until it is
    ''' assigned.
    ''' </summary>
    Enum ResponseWareRendering
        SLIDE_EXPORT = 0
        SCREEN_IMAGE = 1
        WINDOW_IMAGE = 2
    End Enum

    Property ResponseWareRender() As ResponseWareRendering
    Property ResponseWareTextOnly() As Boolean
    Property SendNonPollingSlides As Boolean
    Property EnforceParticipantList As Boolean
    Property InvalidResponseNotification As Boolean
    Property DefaultCountdownTime() As Integer
    Property DefaultCorrectPointValue() As Double
    Property DefaultIncorrectPointValue() As Double

    Property PresentationCardPairedDeviceId As String
    Property PresentationCardProg1 As TPPresentationCardProgOptions
    Property PresentationCardProg2 As TPPresentationCardProgOptions
    Property PresentationCardProg3 As TPPresentationCardProgOptions
    'S-1861-Pairing process for tva device with iPad presenter
    Property EnableiPadPresenter() As Boolean
    Property IpadPresenterPort() As Integer
    'S-1447: Allow user to modify BonjourService Name
    Property BonjourName As String
    Property BonjourInstalled As Boolean

    Property AllowMessaging() As Boolean

    ' ########## Session Options ################
    Property AcceptFirstResponseOnly As Boolean
    Property DefaultBulletStyle() As TTBulletStyle
    Property AutoAdvanceAfterObjects As Boolean

    Property AutoOpenPolling As Boolean
    Property CountdownTimer As TPCountdownType
#Region "Timer Options"
    ''' <summary>
    ''' NONE is -1 rather than 0, so a field of this type that was never assigned holds SQUARE, not
    ''' NONE. Code testing for "no timer" must compare with NONE, not with zero.
    ''' </summary>
    Enum TPCountdownType
        NONE = -1
        SQUARE = 0
        LETTER = 1
        CLOCK = 2
        GEMSTONE = 3
        FLEXIBLE = 4
    End Enum
#End Region

    Property CountdownImage As String
    Property CountdownSound As String
    Property MultipleResponses As Boolean
    Property ResponseLimit As Integer
    Property AllowDuplicates As Boolean
    Property AllOrNothingScoring As Boolean

    ''' <summary>
    ''' Here NONE is 0, the reverse of TPCountdownType, so an unassigned PromptType field already
    ''' means no prompt.
    ''' </summary>
    Enum PromptTypes
        NONE = 0
        BEVEL = 1
        EXPLOSION = 2
        SPEECH = 3
        MARQUIS = 4
    End Enum

    Property PromptType As PromptTypes

    Property PromptMessage As String
    Property DisplayCorrectRespondersOnly As Boolean
    Property ParticipantInfo_FastestResponders As TTParticipantDisplay
    Property ParticipantCount_FastestResponders As Integer

    Property ParticipantInfo_ParticipantScores As TTParticipantDisplay
    Property ParticipantCount_ParticipantScores As Integer
    ''' <summary>
    ''' Participant scores and team scores each have their own TTScoreCalculation, so the two
    ''' displays can total points differently.
    ''' </summary>
    Property ScoreCalculation_ParticipantScores() As TTScoreCalculation

    Property TeamDisplayCount As Integer
    Property IncludeTeamsWithNegativePoints As Boolean
    Property ScoreCalculation_TeamScores() As TTScoreCalculation

    Property IncludeNonResponders As Boolean

    Property RacingWinnerBoard() As Boolean
    Property Threshhold() As Integer
    Property AnimatedImage() As String

    Property UseNewUI() As Boolean
    Property CollapseShowbar() As Boolean
    Property DisplayShowbar() As Boolean
    Property IncludePPPresentation() As Boolean
    Property UseSecondaryMonitor() As Boolean
    Property AddInAlwaysLoaded() As Boolean
    Property BackupSessions() As Boolean
    Property OpenConnectionInfoOnPresentationStart() As Boolean
    Property SelectDraleZaTab() As Boolean

    ''' <summary>
    ''' Each shortcut is kept as a String rather than a Keys value, so turning it into a keystroke
    ''' is left to the code that reads it.
    ''' </summary>
    Property ShortcutKey_RepollSlide() As String
    Property ShortcutKey_ShowHideCountdownTimer() As String
    Property ShortcutKey_PlayPauseCountdownTimer() As String
    Property ShortcutKey_ShowHideResponseGrid() As String
    Property ShortcutKey_ShowHideConnectionInfo() As String
    Property ShortcutKey_ShowHideChart() As String
    Property ShortcutKey_ShowHidePresentationWindow() As String
    Property ShortcutKey_ShowHideShowbar() As String
    Property ShortcutKey_StartStopPolling() As String

    Property ShortcutKey_ToggleResponses() As String
    Property ShortcutKey_ToggleAttendance() As String

    Property TaskPaneLocation() As String
    Property QuestionOptionsExpanded As Boolean
    Property ScoringOptionsExpanded As Boolean
    Property PollingOptionsExpanded As Boolean
    Property GroupingOptionsExpanded As Boolean
    Property SuppressDemographicWarning As Boolean

#Region "Chart Settings"
    ' S-1248 : Turn off the polling slides results slides on marking a Poll as complete from the showbar
    Property ResultSlide_HidePollingSlideResults() As Boolean
#End Region

    Property ImportSchemeId() As String

End Interface
