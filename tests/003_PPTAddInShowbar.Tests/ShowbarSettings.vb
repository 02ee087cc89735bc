' The main program's settings object as the showbar reads it (013's TCSettings in the program).
Imports System.ComponentModel
Imports Lorvonia.TTResponseSources

''' <summary>
''' Members here also implement ITTResponseSourceSettings, IMelveRenSettings, iTTGridSettings,
''' ITTChartSettings and INotifyPropertyChanged, which the language allows only because the three
''' listed interfaces inherit them. Every auto-property starts at its type's default (False, 0, 0.0,
''' Nothing or the enum's zero value) unless it is set, as the fixture's object initializer does for
''' a few.
''' </summary>
Public Class ShowbarSettings
    Implements PPTAddInShowbar.iTTTPSettings, TTMessaging.iTTMessageSettings, TTUserControls.iTTUserControlSettings

    ''' <summary>
    ''' This array backs the default Item indexer directly and holds ten entries, so valid indexes
    ''' run from 0 to 9. It is public and never copied, so writes through Item and writes to Slots
    ''' are seen by both.
    ''' </summary>
    Public Slots() As Integer = {41, 46, 51, 56, 61, 66, 71, 76, 81, 82}
    ''' <summary>
    ''' The field is never assigned, so it stays False and IsDebugMode always returns False.
    ''' </summary>
    Private ReadOnly _IsDebugMode As Boolean
    ''' <summary>
    ''' The same array is returned on every read, so a caller that changes an element changes it for
    ''' all later reads too.
    ''' </summary>
    Private ReadOnly _AWChartColors As Color() = {Color.Blue, Color.Red, Color.Green}
    ''' <summary>
    ''' Arial at size 10, created once with the object and returned on every TableFont read.
    ''' </summary>
    Private ReadOnly _TableFont As New Font("Arial", 10)
    ''' <summary>
    ''' Declared for INotifyPropertyChanged; no setter in this class raises it, so subscribers get
    ''' no call from here.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' These three events are declared for iTTTPSettings; nothing in this class raises them, so
    ''' handlers the showbar adds are kept but never called from here.
    ''' </summary>
    Public Event ApplyAll(ByVal Setting As String, ByVal Value As String) Implements PPTAddInShowbar.iTTTPSettings.ApplyAll
    Public Event ShortcutKeyChanged() Implements PPTAddInShowbar.iTTTPSettings.ShortcutKeyChanged
    Public Event PW_PropertyChanged(ByVal PropertyName As String, ByVal PropertyValue As String) Implements PPTAddInShowbar.iTTTPSettings.PW_PropertyChanged
    ''' <summary>
    ''' Returns Nothing, so a caller asking for the program's path here gets no value.
    ''' </summary>
    Public Function EXECPATH() As String Implements PPTAddInShowbar.iTTTPSettings.EXECPATH
        Return Nothing
    End Function
    ''' <summary>
    ''' One empty method serves SaveFormLocation for all three interfaces, so no window position is
    ''' stored.
    ''' </summary>
    Public Sub SaveFormLocation(oForm As System.Windows.Forms.Form) Implements PPTAddInShowbar.iTTTPSettings.SaveFormLocation, TTMessaging.iTTMessageSettings.SaveFormLocation, TTUserControls.iTTUserControlSettings.SaveFormLocation
    End Sub
    ''' <summary>
    ''' This is likewise empty for all three interfaces, so the call moves no window.
    ''' </summary>
    Public Sub LoadFormLocation(oForm As System.Windows.Forms.Form) Implements PPTAddInShowbar.iTTTPSettings.LoadFormLocation, TTMessaging.iTTMessageSettings.LoadFormLocation, TTUserControls.iTTUserControlSettings.LoadFormLocation
    End Sub
    ''' <summary>
    ''' This and the display requests below return at once without showing anything, so no settings,
    ''' hardware, about or licence window opens from these calls.
    ''' </summary>
    Public Sub DisplaySettings() Implements PPTAddInShowbar.iTTTPSettings.DisplaySettings
    End Sub
    Public Sub DisplayHardwareSettings() Implements PPTAddInShowbar.iTTTPSettings.DisplayHardwareSettings
    End Sub
    Public Sub DisplayAbout() Implements PPTAddInShowbar.iTTTPSettings.DisplayAbout
    End Sub
    Public Sub LicenseCheck() Implements PPTAddInShowbar.iTTTPSettings.LicenseCheck
    End Sub
    ''' <summary>
    ''' The fixture sets this to True.
    ''' </summary>
    Public Property AutoSaveSessions As Boolean Implements PPTAddInShowbar.iTTTPSettings.AutoSaveSessions
    ''' <summary>
    ''' There is no setter, so tests cannot turn debug mode on through this object.
    ''' </summary>
    Public ReadOnly Property IsDebugMode As Boolean Implements PPTAddInShowbar.iTTTPSettings.IsDebugMode
        Get
            Return _IsDebugMode
        End Get
    End Property
    ''' <summary>
    ''' Left at the enum's zero value, as are the other enum settings that the fixture does not set.
    ''' </summary>
    Public Property ResponseWareRender As PPTAddInShowbar.iTTTPSettings.ResponseWareRendering Implements PPTAddInShowbar.iTTTPSettings.ResponseWareRender
    Public Property ResponseWareTextOnly As Boolean Implements PPTAddInShowbar.iTTTPSettings.ResponseWareTextOnly
    Public Property SendNonPollingSlides As Boolean Implements PPTAddInShowbar.iTTTPSettings.SendNonPollingSlides
    Public Property EnforceParticipantList As Boolean Implements PPTAddInShowbar.iTTTPSettings.EnforceParticipantList
    Public Property InvalidResponseNotification As Boolean Implements PPTAddInShowbar.iTTTPSettings.InvalidResponseNotification
    ''' <summary>
    ''' The fixture sets this to 30.
    ''' </summary>
    Public Property DefaultCountdownTime As Integer Implements PPTAddInShowbar.iTTTPSettings.DefaultCountdownTime
    ''' <summary>
    ''' Double settings start at 0.0, so both default point values are zero unless a test sets them.
    ''' </summary>
    Public Property DefaultCorrectPointValue As Double Implements PPTAddInShowbar.iTTTPSettings.DefaultCorrectPointValue
    Public Property DefaultIncorrectPointValue As Double Implements PPTAddInShowbar.iTTTPSettings.DefaultIncorrectPointValue
    ''' <summary>
    ''' Nothing unless set, as with every String setting here.
    ''' </summary>
    Public Property PresentationCardPairedDeviceId As String Implements PPTAddInShowbar.iTTTPSettings.PresentationCardPairedDeviceId
    ''' <summary>
    ''' The three card options share one enum type, and each starts at its zero value.
    ''' </summary>
    Public Property PresentationCardProg1 As Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions Implements PPTAddInShowbar.iTTTPSettings.PresentationCardProg1
    Public Property PresentationCardProg2 As Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions Implements PPTAddInShowbar.iTTTPSettings.PresentationCardProg2
    Public Property PresentationCardProg3 As Lorvonia.TTResponseSources.Settings.TPPresentationCardProgOptions Implements PPTAddInShowbar.iTTTPSettings.PresentationCardProg3
    ''' <summary>
    ''' Left False, with the port below at 0.
    ''' </summary>
    Public Property EnableiPadPresenter As Boolean Implements PPTAddInShowbar.iTTTPSettings.EnableiPadPresenter
    ''' <summary>
    ''' 0 while unset, like every Integer setting the fixture leaves alone.
    ''' </summary>
    Public Property IpadPresenterPort As Integer Implements PPTAddInShowbar.iTTTPSettings.IpadPresenterPort
    Public Property BonjourName As String Implements PPTAddInShowbar.iTTTPSettings.BonjourName
    Public Property BonjourInstalled As Boolean Implements PPTAddInShowbar.iTTTPSettings.BonjourInstalled
    ''' <summary>
    ''' This one property implements the member of both iTTTPSettings and ITTResponseSourceSettings,
    ''' so the showbar and the response source read one value. The fixture sets it to True.
    ''' </summary>
    Public Property AllowMessaging As Boolean Implements PPTAddInShowbar.iTTTPSettings.AllowMessaging, ITTResponseSourceSettings.AllowMessaging
    ''' <summary>
    ''' Left False, as are the other Boolean polling and scoring options the fixture does not set.
    ''' </summary>
    Public Property AcceptFirstResponseOnly As Boolean Implements PPTAddInShowbar.iTTTPSettings.AcceptFirstResponseOnly
    Public Property DefaultBulletStyle As TTBulletStyle Implements PPTAddInShowbar.iTTTPSettings.DefaultBulletStyle
    Public Property AutoAdvanceAfterObjects As Boolean Implements PPTAddInShowbar.iTTTPSettings.AutoAdvanceAfterObjects
    Public Property AutoOpenPolling As Boolean Implements PPTAddInShowbar.iTTTPSettings.AutoOpenPolling
    Public Property CountdownTimer As PPTAddInShowbar.iTTTPSettings.TPCountdownType Implements PPTAddInShowbar.iTTTPSettings.CountdownTimer
    Public Property CountdownImage As String Implements PPTAddInShowbar.iTTTPSettings.CountdownImage
    Public Property CountdownSound As String Implements PPTAddInShowbar.iTTTPSettings.CountdownSound
    Public Property MultipleResponses As Boolean Implements PPTAddInShowbar.iTTTPSettings.MultipleResponses
    Public Property ResponseLimit As Integer Implements PPTAddInShowbar.iTTTPSettings.ResponseLimit
    Public Property AllowDuplicates As Boolean Implements PPTAddInShowbar.iTTTPSettings.AllowDuplicates
    Public Property AllOrNothingScoring As Boolean Implements PPTAddInShowbar.iTTTPSettings.AllOrNothingScoring
    Public Property PromptType As PPTAddInShowbar.iTTTPSettings.PromptTypes Implements PPTAddInShowbar.iTTTPSettings.PromptType
    Public Property PromptMessage As String Implements PPTAddInShowbar.iTTTPSettings.PromptMessage
    Public Property DisplayCorrectRespondersOnly As Boolean Implements PPTAddInShowbar.iTTTPSettings.DisplayCorrectRespondersOnly
    Public Property ParticipantInfo_FastestResponders As TTParticipantDisplay Implements PPTAddInShowbar.iTTTPSettings.ParticipantInfo_FastestResponders
    Public Property ParticipantCount_FastestResponders As Integer Implements PPTAddInShowbar.iTTTPSettings.ParticipantCount_FastestResponders
    Public Property ParticipantInfo_ParticipantScores As TTParticipantDisplay Implements PPTAddInShowbar.iTTTPSettings.ParticipantInfo_ParticipantScores
    Public Property ParticipantCount_ParticipantScores As Integer Implements PPTAddInShowbar.iTTTPSettings.ParticipantCount_ParticipantScores
    Public Property ScoreCalculation_ParticipantScores As TTScoreCalculation Implements PPTAddInShowbar.iTTTPSettings.ScoreCalculation_ParticipantScores
    ''' <summary>
    ''' TeamDisplayCount and the participant counts above start at 0.
    ''' </summary>
    Public Property TeamDisplayCount As Integer Implements PPTAddInShowbar.iTTTPSettings.TeamDisplayCount
    Public Property IncludeTeamsWithNegativePoints As Boolean Implements PPTAddInShowbar.iTTTPSettings.IncludeTeamsWithNegativePoints
    Public Property ScoreCalculation_TeamScores As TTScoreCalculation Implements PPTAddInShowbar.iTTTPSettings.ScoreCalculation_TeamScores
    Public Property IncludeNonResponders As Boolean Implements PPTAddInShowbar.iTTTPSettings.IncludeNonResponders
    Public Property RacingWinnerBoard As Boolean Implements PPTAddInShowbar.iTTTPSettings.RacingWinnerBoard
    Public Property Threshhold As Integer Implements PPTAddInShowbar.iTTTPSettings.Threshhold
    Public Property AnimatedImage As String Implements PPTAddInShowbar.iTTTPSettings.AnimatedImage
    ''' <summary>
    ''' UseNewUI, CollapseShowbar and the other layout flags start False, except DisplayShowbar.
    ''' </summary>
    Public Property UseNewUI As Boolean Implements PPTAddInShowbar.iTTTPSettings.UseNewUI
    Public Property CollapseShowbar As Boolean Implements PPTAddInShowbar.iTTTPSettings.CollapseShowbar
    ''' <summary>
    ''' The fixture sets this to True.
    ''' </summary>
    Public Property DisplayShowbar As Boolean Implements PPTAddInShowbar.iTTTPSettings.DisplayShowbar
    Public Property IncludePPPresentation As Boolean Implements PPTAddInShowbar.iTTTPSettings.IncludePPPresentation
    Public Property UseSecondaryMonitor As Boolean Implements PPTAddInShowbar.iTTTPSettings.UseSecondaryMonitor
    Public Property AddInAlwaysLoaded As Boolean Implements PPTAddInShowbar.iTTTPSettings.AddInAlwaysLoaded
    Public Property BackupSessions As Boolean Implements PPTAddInShowbar.iTTTPSettings.BackupSessions
    Public Property OpenConnectionInfoOnPresentationStart As Boolean Implements PPTAddInShowbar.iTTTPSettings.OpenConnectionInfoOnPresentationStart
    Public Property SelectDraleZaTab As Boolean Implements PPTAddInShowbar.iTTTPSettings.SelectDraleZaTab
    ''' <summary>
    ''' The shortcut strings stay Nothing unless a test assigns them, and assigning one changes only
    ''' the stored value.
    ''' </summary>
    Public Property ShortcutKey_RepollSlide As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_RepollSlide
    Public Property ShortcutKey_ShowHideCountdownTimer As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ShowHideCountdownTimer
    Public Property ShortcutKey_PlayPauseCountdownTimer As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_PlayPauseCountdownTimer
    Public Property ShortcutKey_ShowHideResponseGrid As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ShowHideResponseGrid
    Public Property ShortcutKey_ShowHideConnectionInfo As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ShowHideConnectionInfo
    Public Property ShortcutKey_ShowHideChart As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ShowHideChart
    Public Property ShortcutKey_ShowHidePresentationWindow As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ShowHidePresentationWindow
    Public Property ShortcutKey_ShowHideShowbar As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ShowHideShowbar
    Public Property ShortcutKey_StartStopPolling As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_StartStopPolling
    Public Property ShortcutKey_ToggleResponses As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ToggleResponses
    Public Property ShortcutKey_ToggleAttendance As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ToggleAttendance
    Public Property TaskPaneLocation As String Implements PPTAddInShowbar.iTTTPSettings.TaskPaneLocation
    Public Property QuestionOptionsExpanded As Boolean Implements PPTAddInShowbar.iTTTPSettings.QuestionOptionsExpanded
    Public Property ScoringOptionsExpanded As Boolean Implements PPTAddInShowbar.iTTTPSettings.ScoringOptionsExpanded
    Public Property PollingOptionsExpanded As Boolean Implements PPTAddInShowbar.iTTTPSettings.PollingOptionsExpanded
    Public Property GroupingOptionsExpanded As Boolean Implements PPTAddInShowbar.iTTTPSettings.GroupingOptionsExpanded
    Public Property SuppressDemographicWarning As Boolean Implements PPTAddInShowbar.iTTTPSettings.SuppressDemographicWarning
    Public Property ResultSlide_HidePollingSlideResults As Boolean Implements PPTAddInShowbar.iTTTPSettings.ResultSlide_HidePollingSlideResults
    Public Property ImportSchemeId As String Implements PPTAddInShowbar.iTTTPSettings.ImportSchemeId
    ''' <summary>
    ''' Reads and writes Slots(Index) with no bounds check of its own. For example, settings(0)
    ''' gives 41 and settings(9) gives 82, while settings(10) throws IndexOutOfRangeException from
    ''' the array.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As Integer Implements ITTResponseSourceSettings.Item
        Get
            Return Slots(Index)
        End Get
        Set(value As Integer)
            ' A write replaces the entry in the shared array, so after settings(2) = 50, Slots(2)
            ' reads 50.
            Slots(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' All the response source settings below are left unset: remote polling is off with port 0,
    ''' the strings are Nothing, the timeout modifier is 0.0 and ProxyInfo is Nothing.
    ''' </summary>
    Public Property EnableRemotePoll As Boolean Implements ITTResponseSourceSettings.EnableRemotePoll
    Public Property RemotePollPort As Integer Implements ITTResponseSourceSettings.RemotePollPort
    Public Property ForceChannelChange As Boolean Implements ITTResponseSourceSettings.ForceChannelChange
    Public Property PulseJoinCode As Integer Implements ITTResponseSourceSettings.PulseJoinCode
    Public Property LanguageCode As String Implements ITTResponseSourceSettings.LanguageCode
    Public Property ResponseWareProxyUrl As String Implements ITTResponseSourceSettings.ResponseWareProxyUrl
    Public Property ResponseWareTimeoutModifier As Double Implements ITTResponseSourceSettings.ResponseWareTimeoutModifier
    Public Property ProxyInfo As ProxyInfo Implements ITTResponseSourceSettings.ProxyInfo
    ''' <summary>
    ''' These implement IMelveRenSettings members, which reach this class through one of the three
    ''' listed interfaces; both stay False.
    ''' </summary>
    Public Property PreferOriginalWebsockets As Boolean Implements Lorvonia.MelveRen.IMelveRenSettings.PreferOriginalWebsockets
    Public Property AlwaysDisconnectOnNetworkChange As Boolean Implements Lorvonia.MelveRen.IMelveRenSettings.AlwaysDisconnectOnNetworkChange
    ''' <summary>
    ''' The fixture sets this to TABLE, while the AW grid type below keeps the enum's zero value.
    ''' </summary>
    Public Property TPResponseGridType As TTQuestion.TTResponseGrid Implements TTResponseGrids.iTTGridSettings.TPResponseGridType
    Public Property TPCellText As TTResponseGrids.iTTGridSettings.eCellText Implements TTResponseGrids.iTTGridSettings.TPCellText
    ''' <summary>
    ''' The fixture sets this to 10, while TPAWFontSize stays 0.
    ''' </summary>
    Public Property TPFontSize As Integer Implements TTResponseGrids.iTTGridSettings.TPFontSize
    Public Property AWResponseGrid As Boolean Implements TTResponseGrids.iTTGridSettings.AWResponseGrid
    Public Property TPAWResponseGridType As TTQuestion.TTResponseGrid Implements TTResponseGrids.iTTGridSettings.TPAWResponseGridType
    ''' <summary>
    ''' The eCellText values for both grids start at the enum's zero value.
    ''' </summary>
    Public Property TPAWCellText As TTResponseGrids.iTTGridSettings.eCellText Implements TTResponseGrids.iTTGridSettings.TPAWCellText
    Public Property TPAWFontSize As Integer Implements TTResponseGrids.iTTGridSettings.TPAWFontSize
    ''' <summary>
    ''' The chart settings stay unset, apart from the two read-only properties below.
    ''' </summary>
    Public Property TPResponseDivisor As TTChart.ITTChartSettings.TTResponseDivisor Implements TTChart.ITTChartSettings.TPResponseDivisor
    Public Property AWResponseDivisor As TTChart.ITTChartSettings.TTResponseDivisor Implements TTChart.ITTChartSettings.AWResponseDivisor
    Public Property AWShowResults As Boolean Implements TTChart.ITTChartSettings.AWShowResults
    Public Property AWChartType As TTChart.ITTChartSettings.TTChartType Implements TTChart.ITTChartSettings.AWChartType
    Public Property AWChartValueFormat As TTChart.ITTChartSettings.DataValueFormat Implements TTChart.ITTChartSettings.AWChartValueFormat
    Public Property AWChartLabelFormat As TTChart.ITTChartSettings.LabelFormat Implements TTChart.ITTChartSettings.AWChartLabelFormat
    Public ReadOnly Property AWChartColors As Color() Implements TTChart.ITTChartSettings.AWChartColors
        Get
            Return _AWChartColors
        End Get
    End Property
    Public ReadOnly Property TableFont As Font Implements TTChart.ITTChartSettings.TableFont
        Get
            Return _TableFont
        End Get
    End Property
    ''' <summary>
    ''' The messaging settings stay unset: column width 0, zoom 0.0 and participant events off.
    ''' </summary>
    Public Property RecipientColumnWidth As Integer Implements TTMessaging.iTTMessageSettings.RecipientColumnWidth
    Public Property ZoomLevel As Double Implements TTMessaging.iTTMessageSettings.ZoomLevel
    Public Property ShowParticipantEvents As Boolean Implements TTMessaging.iTTMessageSettings.ShowParticipantEvents
    ''' <summary>
    ''' Int32 is the same type as Integer; the fixture sets this to 10.
    ''' </summary>
    Public Property AttendanceFontSize As Int32 Implements TTUserControls.iTTUserControlSettings.AttendanceFontSize
    ''' <summary>
    ''' This stays 0 unless a test sets it.
    ''' </summary>
    Public Property RegistrationParticipantsPerPage As Int32 Implements TTUserControls.iTTUserControlSettings.RegistrationParticipantsPerPage
End Class
