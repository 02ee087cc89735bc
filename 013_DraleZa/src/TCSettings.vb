' The program's settings: one object that 013 hands to every part as that part's settings interface, kept as an XML file.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTSessionLibrary
Imports TTChart

''' <summary>
''' One instance implements every listed settings interface. A property bound to several interfaces
''' through Implements holds a single value, and each consumer reads and writes that value.
''' Properties with no Implements clause can be reached only through the TCSettings type. Save and
''' Load still persist them, because they treat every public writable property alike.
''' </summary>
Public Class TCSettings
    Implements ITTResponseSourceSettings, ITTChartSettings, TTResponseGrids.iTTGridSettings, TTPollingController.ITTControllerSettings,
        PPTAddInShowbar.iTTTPSettings, SyraTix.iTTTPAWSettings, TTMessaging.iTTMessageSettings, ELLEREN.iELLERENSettings,
        TTUserControls.iTTUserControlSettings, TorleVia.ITTTKSettings

    ''' <summary>
    ''' Save writes enum values as their numbers. Renumbering the members of this enum or the ones
    ''' below would change the meaning of settings files already written.
    ''' </summary>
    Public Enum ImportAction
        Move = 0
        Leave = 1
        Prompt = 2
    End Enum

    ''' <summary>
    ''' SelectedPollingOption starts at PowerPoint (0) until a saved value replaces it.
    ''' </summary>
    Public Enum PollingOptions
        PowerPoint = 0
        Anywhere = 1
        SelfPaced = 2
    End Enum

    ''' <summary>
    ''' Stored as 0 or 1 in the settings file, like every enum here.
    ''' </summary>
    Public Enum eInstallType
        Install = 0
        Relative = 1
    End Enum

    ''' <summary>
    ''' This event implements INotifyPropertyChanged although that interface is not in the class's
    ''' list, so one of the listed interfaces must inherit it. Only the ResponseWareTextOnly setter
    ''' raises it; every other property changes without notice.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raised only through RaiseApplyAll, since an event can be raised only inside its declaring
    ''' class.
    ''' </summary>
    Public Event ApplyAll(ByVal Setting As String, ByVal Value As String) Implements PPTAddInShowbar.iTTTPSettings.ApplyAll
    Public Event ShortcutKeyChanged() Implements PPTAddInShowbar.iTTTPSettings.ShortcutKeyChanged
    ''' <summary>
    ''' OnPWPropertyChanged raises this for the three presenter settings: EnableiPadPresenter,
    ''' IpadPresenterPort and BonjourName. Each value is passed as text.
    ''' </summary>
    Public Event PW_PropertyChanged(ByVal PropertyName As String, ByVal PropertyValue As String) Implements PPTAddInShowbar.iTTTPSettings.PW_PropertyChanged
    ' The Anywhere interface declares the same two events with its own delegate types; both are raised together.
    Private Event AWShortcutKeyChanged() Implements SyraTix.iTTTPAWSettings.ShortcutKeyChanged
    Private Event AWPW_PropertyChanged(ByVal PropertyName As String, ByVal PropertyValue As String) Implements SyraTix.iTTTPAWSettings.PW_PropertyChanged
    ''' <summary>
    ''' The self-paced interface declares only a shortcut-change event. For that reason
    ''' OnPWPropertyChanged raises two events while OnShortcutKeyChanged raises three.
    ''' </summary>
    Private Event TKShortcutKeyChanged() Implements TorleVia.ITTTKSettings.ShortcutKeyChanged

    ''' <summary>
    ''' All three events are raised so that a handler attached through any of the three interfaces
    ''' hears about the change. SetShortcut calls this only when a key's text really differs.
    ''' </summary>
    Private Sub OnShortcutKeyChanged()
        RaiseEvent ShortcutKeyChanged()
        RaiseEvent AWShortcutKeyChanged()
        RaiseEvent TKShortcutKeyChanged()
    End Sub

    ''' <summary>
    ''' Listeners of the showbar interface and of the Anywhere interface both receive the name and
    ''' the new value.
    ''' </summary>
    Private Sub OnPWPropertyChanged(ByVal sName As String, ByVal sValue As String)
        RaiseEvent PW_PropertyChanged(sName, sValue)
        RaiseEvent AWPW_PropertyChanged(sName, sValue)
    End Sub

    ''' <summary>Where Save writes; Load and SetPath set it.</summary>
    Public _SettingsPath As String = Nothing
    ''' <summary>
    ''' Stays Nothing until SetCurrentLanguage runs. While it is Nothing, LanguageChanged reports
    ''' False.
    ''' </summary>
    Private _languageAtStart As String = Nothing
    ''' <summary>
    ''' Form Name maps to "left;top;width;height" text. The text is parsed only by LoadFormLocation
    ''' and written out by Save as FormLocation elements. Two forms with the same Name share one
    ''' entry.
    ''' </summary>
    Private ReadOnly _formLocations As New Dictionary(Of String, String)

#Region "Program"
    Public Property InstallType As eInstallType = eInstallType.Relative
    Public Property AcceptedEULA As Boolean = False
    Public Property EULAHash As String = ""
    Public Property Language As String = "default"
    Public Property AutoUpdate As Boolean = True
    Public Property NextVersionCheck As Date = Date.MinValue
    Public Property SkipVersion As String = ""
    Public Property AnalyticsEnabled As Boolean = True
    Public Property ResetSettingsUponClose As Boolean = False
    Public Property AddInAlwaysLoaded As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.AddInAlwaysLoaded
    ''' <summary>
    ''' One value serves the showbar, Anywhere and self-paced interfaces, so a change made through
    ''' one of them is seen by all three.
    ''' </summary>
    Public Property AutoSaveSessions As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.AutoSaveSessions, SyraTix.iTTTPAWSettings.AutoSaveSessions, TorleVia.ITTTKSettings.AutoSaveSessions
    Public Property BackupSessions As Boolean = True Implements PPTAddInShowbar.iTTTPSettings.BackupSessions, SyraTix.iTTTPAWSettings.BackupSessions
    Public Property BackupSessionPurge As Integer = 30
    Public Property DefaultSaveLocation As String = ""
    Public Property SecondarySaveLocation As String = ""
    Public Property DisplaySecondarySaveLocation As Boolean = False
    Public Property DefaultImportAction As ImportAction = ImportAction.Prompt
    Public Property SelectedPollingOption As PollingOptions = PollingOptions.PowerPoint
    Public Property QuestionTipNumber As Integer = 1
    Public Property ShowQuestionListWizardSettings As Boolean = False
    Public Property HideVersionWarningMessage As Boolean = False
    Public Property ExportSchemeId As String = ""
    Public Property ImportSchemeId As String = "" Implements PPTAddInShowbar.iTTTPSettings.ImportSchemeId
    Public Property IsAdminLocked As Boolean = False
    Public Property UseNewUI As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.UseNewUI
    Public Property SelectDraleZaTab As Boolean = True Implements PPTAddInShowbar.iTTTPSettings.SelectDraleZaTab
#End Region

#Region "Connections"
    ''' <summary>Preferred channel of each of the 10 receivers (1 to 82).</summary>
    Public Property ReceiverChannels As Integer() = {41, 41, 41, 41, 41, 41, 41, 41, 41, 41}

    ''' <summary>
    ''' Indexes straight into ReceiverChannels, so valid indexes are 0 to its length minus 1 (0 to 9
    ''' by default); any other index throws. Save and Load skip this property because it has an
    ''' index parameter. The array is persisted through ReceiverChannels instead.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As Integer Implements ITTResponseSourceSettings.Item
        Get
            Return ReceiverChannels(Index)
        End Get
        Set(ByVal value As Integer)
            ' Writes into the existing array in place. No event is raised.
            ReceiverChannels(Index) = value
        End Set
    End Property

    Public Property AllowMessaging As Boolean = True Implements ITTResponseSourceSettings.AllowMessaging, PPTAddInShowbar.iTTTPSettings.AllowMessaging, SyraTix.iTTTPAWSettings.AllowMessaging
    Public Property EnableRemotePoll As Boolean = False Implements ITTResponseSourceSettings.EnableRemotePoll
    Public Property RemotePollPort As Integer = 2048 Implements ITTResponseSourceSettings.RemotePollPort
    Public Property EnableRemotePollMonitor As Boolean = False
    Public Property RemotePollMonitorPort As Integer = 2049
    Public Property ForceChannelChange As Boolean = False Implements ITTResponseSourceSettings.ForceChannelChange
    Public Property PulseJoinCode As Integer = 0 Implements ITTResponseSourceSettings.PulseJoinCode
    Public Property LanguageCode As String = "en" Implements ITTResponseSourceSettings.LanguageCode
    Public Property ResponseWareProxyUrl As String = "" Implements ITTResponseSourceSettings.ResponseWareProxyUrl
    Public Property ResponseWareTimeoutModifier As Double = 1 Implements ITTResponseSourceSettings.ResponseWareTimeoutModifier
    ''' <summary>
    ''' Load and Save do not use a type converter here: ProxyInfo turns itself into text and reads
    ''' itself back.
    ''' </summary>
    Public Property ProxyInfo As New ProxyInfo Implements ITTResponseSourceSettings.ProxyInfo
    ''' <summary>
    ''' IMelveRenSettings is not in the class's list, so it must come in through one of the listed
    ''' interfaces that inherits it.
    ''' </summary>
    Public Property PreferOriginalWebsockets As Boolean = False Implements Lorvonia.MelveRen.IMelveRenSettings.PreferOriginalWebsockets
    Public Property AlwaysDisconnectOnNetworkChange As Boolean = False Implements Lorvonia.MelveRen.IMelveRenSettings.AlwaysDisconnectOnNetworkChange
    ''' <summary>
    ''' Self-paced polling uses its own TKEnforceParticipantList, so changing this value does not
    ''' affect that mode.
    ''' </summary>
    Public Property EnforceParticipantList As Boolean = False Implements TTPollingController.ITTControllerSettings.EnforceParticipantList, PPTAddInShowbar.iTTTPSettings.EnforceParticipantList
    Public Property InvalidResponseNotification As Boolean = False Implements TTPollingController.ITTControllerSettings.InvalidResponseNotification, PPTAddInShowbar.iTTTPSettings.InvalidResponseNotification
    Public Property BonjourInstalled As Boolean = False Implements TTPollingController.ITTControllerSettings.BonjourInstalled, PPTAddInShowbar.iTTTPSettings.BonjourInstalled
    Public Property PresentationCardPairedDeviceId As String = "" Implements PPTAddInShowbar.iTTTPSettings.PresentationCardPairedDeviceId, SyraTix.iTTTPAWSettings.PresentationCardPairedDeviceId
    Public Property PresentationCardProg1 As Settings.TPPresentationCardProgOptions = Settings.TPPresentationCardProgOptions.Timer Implements PPTAddInShowbar.iTTTPSettings.PresentationCardProg1, SyraTix.iTTTPAWSettings.PresentationCardProg1
    Public Property PresentationCardProg2 As Settings.TPPresentationCardProgOptions = Settings.TPPresentationCardProgOptions.ShowResponses Implements PPTAddInShowbar.iTTTPSettings.PresentationCardProg2, SyraTix.iTTTPAWSettings.PresentationCardProg2
    Public Property PresentationCardProg3 As Settings.TPPresentationCardProgOptions = Settings.TPPresentationCardProgOptions.ShowConnectionInfo Implements PPTAddInShowbar.iTTTPSettings.PresentationCardProg3, SyraTix.iTTTPAWSettings.PresentationCardProg3

    Private _enableiPadPresenter As Boolean = False
    Public Property EnableiPadPresenter As Boolean Implements TTPollingController.ITTControllerSettings.EnableiPadPresenter, PPTAddInShowbar.iTTTPSettings.EnableiPadPresenter
        Get
            Return _enableiPadPresenter
        End Get
        Set(ByVal value As Boolean)
            ' On a single-line If, the statements after the colon belong to the If. The event
            ' therefore fires only when the value differs. A setting loaded with its current value
            ' stays silent; a loaded value that differs raises the event.
            If value <> _enableiPadPresenter Then _enableiPadPresenter = value : OnPWPropertyChanged("EnableiPadPresenter", CStr(value))
        End Set
    End Property

    Private _ipadPresenterPort As Integer = 6090
    Public Property IpadPresenterPort As Integer Implements TTPollingController.ITTControllerSettings.IpadPresenterPort, PPTAddInShowbar.iTTTPSettings.IpadPresenterPort
        Get
            Return _ipadPresenterPort
        End Get
        Set(ByVal value As Integer)
            ' The port is sent as text, for example 6090 becomes "6090".
            If value <> _ipadPresenterPort Then _ipadPresenterPort = value : OnPWPropertyChanged("IpadPresenterPort", CStr(value))
        End Set
    End Property

    ''' <summary>
    ''' Taken from the machine name when the settings object is built, so a saved value overrides it
    ''' only after Load.
    ''' </summary>
    Private _bonjourName As String = Environment.MachineName
    Public Property BonjourName As String Implements TTPollingController.ITTControllerSettings.BonjourName, PPTAddInShowbar.iTTTPSettings.BonjourName
        Get
            Return _bonjourName
        End Get
        Set(ByVal value As String)
            ' Same change-only rule as the presenter settings above; the value is passed
            ' unchanged.
            If value <> _bonjourName Then _bonjourName = value : OnPWPropertyChanged("BonjourName", value)
        End Set
    End Property

    ''' <summary>The signed-in account's role decides who may lock the receiver channels.</summary>
    Public ReadOnly Property IsAdmin As Boolean
        Get
            ' The role is read on every call, so the result follows the account currently signed
            ' in. String.Equals also accepts a Nothing role, which gives False.
            Return String.Equals(VelviTra.LorviLor.Role, "admin", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    ''' <summary>
    ''' Saves at once, so the lock is written without waiting for another save. Save does nothing
    ''' while no settings path has been set.
    ''' </summary>
    Public Sub AdminLock()
        IsAdminLocked = True
        Save()
    End Sub

    ''' <summary>
    ''' Like AdminLock, this writes the file immediately.
    ''' </summary>
    Public Sub AdminUnlock()
        IsAdminLocked = False
        Save()
    End Sub
#End Region

#Region "Charts and grid"
    ''' <summary>Chart colours: the presentation's scheme, the colours defined here, or correct/incorrect colours (as the add-in reads them).</summary>
    Public Enum TPChartColorType
        ''' <summary>
        ''' Saved as 0, 1 or 2.
        ''' </summary>
        POWERPOINT_SCHEME = 0
        DEFINED = 1
        CORRECT_INCORRECT = 2
    End Enum
    Public Property ChartColorType As TPChartColorType = TPChartColorType.POWERPOINT_SCHEME
    ''' <summary>
    ''' Ten colour numbers; AWChartColors maps each one through QBColor. Save writes them as
    ''' TPChartColors.0 through TPChartColors.9.
    ''' </summary>
    Public Property TPChartColors As Integer() = {3, 6, 10, 45, 32, 50, 13, 4, 9, 55}
    Public Property DefinedLabelColor As Integer = 1
    Public Property TPChartType As ITTChartSettings.TTChartType = ITTChartSettings.TTChartType.BarChart
    Public Property TPChartLabelFormat As ITTChartSettings.LabelFormat = ITTChartSettings.LabelFormat.AnswerText
    Public Property TPChartValueFormat As ITTChartSettings.DataValueFormat = ITTChartSettings.DataValueFormat.Percentage0
    Public Property TPResponseDivisor As ITTChartSettings.TTResponseDivisor = ITTChartSettings.TTResponseDivisor.AllResponseEntries Implements ITTChartSettings.TPResponseDivisor
    Public Property TPShowResults As Boolean = True
    Public Property TPAutoFormatChart As Boolean = True
    Public Property ResultsDisplay As ITTChartSettings.ResultsDisplayType = ITTChartSettings.ResultsDisplayType.SlideAddOn
    Public Property AWResponseDivisor As ITTChartSettings.TTResponseDivisor = ITTChartSettings.TTResponseDivisor.AllResponseEntries Implements ITTChartSettings.AWResponseDivisor
    Public Property AWShowResults As Boolean = True Implements ITTChartSettings.AWShowResults
    Public Property AWChartType As ITTChartSettings.TTChartType = ITTChartSettings.TTChartType.BarChart Implements ITTChartSettings.AWChartType
    Public Property AWChartValueFormat As ITTChartSettings.DataValueFormat = ITTChartSettings.DataValueFormat.Percentage0 Implements ITTChartSettings.AWChartValueFormat
    Public Property AWChartLabelFormat As ITTChartSettings.LabelFormat = ITTChartSettings.LabelFormat.AnswerText Implements ITTChartSettings.AWChartLabelFormat

    Public ReadOnly Property AWChartColors As Color() Implements ITTChartSettings.AWChartColors
        Get
            ' QBColor accepts only 0 to 15, so each number is reduced modulo 16 first: 45 gives
            ' 13, 32 gives 0, 55 gives 7. A new array is built on every read, so changing the
            ' returned array does not change the settings.
            Return TPChartColors.Select(Function(i) ColorTranslator.FromOle(QBColor(i Mod 16))).ToArray()
        End Get
    End Property

    Public ReadOnly Property TableFont As Font Implements ITTChartSettings.TableFont
        Get
            ' A new Font is created on every read, and the caller owns it. The property is
            ' read-only, so it is never saved.
            Return New Font("Tahoma", 12)
        End Get
    End Property

    Public Property TPResponseGrid As Boolean = False
    Public Property TPResponseGridType As TTQuestion.TTResponseGrid = TTQuestion.TTResponseGrid.TABLE Implements TTResponseGrids.iTTGridSettings.TPResponseGridType
    Public Property TPCellText As TTResponseGrids.iTTGridSettings.eCellText = TTResponseGrids.iTTGridSettings.eCellText.Number Implements TTResponseGrids.iTTGridSettings.TPCellText
    Public Property TPFontSize As Integer = 12 Implements TTResponseGrids.iTTGridSettings.TPFontSize
    Public Property TPRotationTime As Integer = 5
    ''' <summary>
    ''' Colours pass through Color's type converter as invariant text in Save and Load.
    ''' </summary>
    Public Property TPCellColor1 As Color = Color.White
    Public Property TPCellColor2 As Color = Color.LightGreen
    Public Property TPCellColor3 As Color = Color.Yellow
    Public Property TPCellColor4 As Color = Color.Orange
    Public Property AWResponseGrid As Boolean = False Implements TTResponseGrids.iTTGridSettings.AWResponseGrid
    Public Property TPAWResponseGridType As TTQuestion.TTResponseGrid = TTQuestion.TTResponseGrid.TABLE Implements TTResponseGrids.iTTGridSettings.TPAWResponseGridType
    Public Property TPAWCellText As TTResponseGrids.iTTGridSettings.eCellText = TTResponseGrids.iTTGridSettings.eCellText.Number Implements TTResponseGrids.iTTGridSettings.TPAWCellText
    Public Property TPAWFontSize As Integer = 12 Implements TTResponseGrids.iTTGridSettings.TPAWFontSize
#End Region

#Region "Slide-show polling"
    Public Property ResponseWareRender As PPTAddInShowbar.iTTTPSettings.ResponseWareRendering = PPTAddInShowbar.iTTTPSettings.ResponseWareRendering.SLIDE_EXPORT Implements PPTAddInShowbar.iTTTPSettings.ResponseWareRender
    Private _responseWareTextOnly As Boolean = False
    ''' <summary>A change is announced (PropertyChanged): the showbar passes it on to the add-in.</summary>
    Public Property ResponseWareTextOnly As Boolean Implements PPTAddInShowbar.iTTTPSettings.ResponseWareTextOnly
        Get
            Return _responseWareTextOnly
        End Get
        Set(ByVal value As Boolean)
            ' Only a real change raises PropertyChanged, so assigning the same value repeatedly
            ' notifies nobody.
            If value <> _responseWareTextOnly Then
                _responseWareTextOnly = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ResponseWareTextOnly"))
            End If
        End Set
    End Property
    Public Property SendNonPollingSlides As Boolean = True Implements PPTAddInShowbar.iTTTPSettings.SendNonPollingSlides
    Public Property AcceptFirstResponseOnly As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.AcceptFirstResponseOnly, SyraTix.iTTTPAWSettings.AcceptFirstResponseOnly
    Public Property DefaultBulletStyle As TTBulletStyle = TTBulletStyle.NUMERIC Implements TTPollingController.ITTControllerSettings.DefaultBulletStyle, PPTAddInShowbar.iTTTPSettings.DefaultBulletStyle
    Public Property AutoAdvanceAfterObjects As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.AutoAdvanceAfterObjects
    Public Property AutoOpenPolling As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.AutoOpenPolling
    Public Property CountdownTimer As PPTAddInShowbar.iTTTPSettings.TPCountdownType = PPTAddInShowbar.iTTTPSettings.TPCountdownType.NONE Implements PPTAddInShowbar.iTTTPSettings.CountdownTimer
    Public Property CountdownImage As String = "" Implements PPTAddInShowbar.iTTTPSettings.CountdownImage
    Public Property CountdownSound As String = "" Implements PPTAddInShowbar.iTTTPSettings.CountdownSound
    Public Property DefaultCountdownTime As Integer = 10 Implements PPTAddInShowbar.iTTTPSettings.DefaultCountdownTime, SyraTix.iTTTPAWSettings.DefaultCountdownTime
    Public Property MultipleResponses As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.MultipleResponses
    Public Property ResponseLimit As Integer = 1 Implements PPTAddInShowbar.iTTTPSettings.ResponseLimit
    Public Property AllowDuplicates As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.AllowDuplicates
    Public Property AllOrNothingScoring As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.AllOrNothingScoring
    Public Property DefaultCorrectPointValue As Double = 1 Implements PPTAddInShowbar.iTTTPSettings.DefaultCorrectPointValue, SyraTix.iTTTPAWSettings.DefaultCorrectPointValue
    Public Property DefaultIncorrectPointValue As Double = 0 Implements PPTAddInShowbar.iTTTPSettings.DefaultIncorrectPointValue, SyraTix.iTTTPAWSettings.DefaultIncorrectPointValue
    Public Property PromptType As PPTAddInShowbar.iTTTPSettings.PromptTypes = PPTAddInShowbar.iTTTPSettings.PromptTypes.NONE Implements PPTAddInShowbar.iTTTPSettings.PromptType
    Public Property PromptMessage As String = "" Implements PPTAddInShowbar.iTTTPSettings.PromptMessage
    Public Property DisplayCorrectRespondersOnly As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.DisplayCorrectRespondersOnly, SyraTix.iTTTPAWSettings.DisplayCorrectRespondersOnly
    Public Property ParticipantInfo_FastestResponders As TTParticipantDisplay = TTParticipantDisplay.NAME Implements PPTAddInShowbar.iTTTPSettings.ParticipantInfo_FastestResponders
    Public Property ParticipantCount_FastestResponders As Integer = 5 Implements PPTAddInShowbar.iTTTPSettings.ParticipantCount_FastestResponders, SyraTix.iTTTPAWSettings.ParticipantCount_FastestResponders
    Public Property ParticipantInfo_ParticipantScores As TTParticipantDisplay = TTParticipantDisplay.NAME Implements PPTAddInShowbar.iTTTPSettings.ParticipantInfo_ParticipantScores
    Public Property ParticipantCount_ParticipantScores As Integer = 5 Implements PPTAddInShowbar.iTTTPSettings.ParticipantCount_ParticipantScores, SyraTix.iTTTPAWSettings.ParticipantCount_ParticipantScores
    Public Property ScoreCalculation_ParticipantScores As TTScoreCalculation = TTScoreCalculation.SESSION Implements PPTAddInShowbar.iTTTPSettings.ScoreCalculation_ParticipantScores
    Public Property TeamDisplayCount As Integer = 5 Implements PPTAddInShowbar.iTTTPSettings.TeamDisplayCount, SyraTix.iTTTPAWSettings.TeamDisplayCount
    Public Property IncludeTeamsWithNegativePoints As Boolean = True Implements PPTAddInShowbar.iTTTPSettings.IncludeTeamsWithNegativePoints
    Public Property ScoreCalculation_TeamScores As TTScoreCalculation = TTScoreCalculation.SESSION Implements PPTAddInShowbar.iTTTPSettings.ScoreCalculation_TeamScores
    Public Property IncludeNonResponders As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.IncludeNonResponders, SyraTix.iTTTPAWSettings.IncludeNonResponders
    Public Property RacingWinnerBoard As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.RacingWinnerBoard
    Public Property Threshhold As Integer = 0 Implements PPTAddInShowbar.iTTTPSettings.Threshhold
    Public Property AnimatedImage As String = "" Implements PPTAddInShowbar.iTTTPSettings.AnimatedImage
    Public Property CollapseShowbar As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.CollapseShowbar
    Public Property DisplayShowbar As Boolean = True Implements PPTAddInShowbar.iTTTPSettings.DisplayShowbar
    Public Property IncludePPPresentation As Boolean = True Implements PPTAddInShowbar.iTTTPSettings.IncludePPPresentation
    Public Property UseSecondaryMonitor As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.UseSecondaryMonitor
    Public Property OpenConnectionInfoOnPresentationStart As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.OpenConnectionInfoOnPresentationStart
    Public Property TaskPaneLocation As String = "" Implements PPTAddInShowbar.iTTTPSettings.TaskPaneLocation
    Public Property QuestionOptionsExpanded As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.QuestionOptionsExpanded
    Public Property ScoringOptionsExpanded As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.ScoringOptionsExpanded
    Public Property PollingOptionsExpanded As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.PollingOptionsExpanded
    Public Property GroupingOptionsExpanded As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.GroupingOptionsExpanded
    Public Property SuppressDemographicWarning As Boolean = False Implements PPTAddInShowbar.iTTTPSettings.SuppressDemographicWarning
    Public Property ResultSlide_HidePollingSlideResults As Boolean = True Implements PPTAddInShowbar.iTTTPSettings.ResultSlide_HidePollingSlideResults

    ''' <summary>
    ''' Read-only and taken from the repository configuration on every read, so Save never writes
    ''' it.
    ''' </summary>
    Public ReadOnly Property IsDebugMode As Boolean Implements PPTAddInShowbar.iTTTPSettings.IsDebugMode
        Get
            Return Turning.Repository.TTConfig.DebugMode
        End Get
    End Property
#End Region

#Region "Shortcut keys"
    ''' <summary>
    ''' Short key names such as "RepollSlide" map to shortcut text. A key that was never set reads
    ''' as an empty string.
    ''' </summary>
    Private ReadOnly _shortcuts As New Dictionary(Of String, String)

    Private Function GetShortcut(ByVal sName As String) As String
        ' A missing key yields "" rather than throwing, so every shortcut property can be read
        ' before anything is assigned.
        Return If(_shortcuts.ContainsKey(sName), _shortcuts(sName), "")
    End Function

    Private Sub SetShortcut(ByVal sName As String, ByVal sValue As String)
        ' In Visual Basic, string "<>" treats Nothing as equal to "". Assigning "" or Nothing to a
        ' key that was never set therefore adds no entry and raises no event.
        If GetShortcut(sName) <> sValue Then
            _shortcuts(sName) = sValue
            OnShortcutKeyChanged()
        End If
    End Sub

    ''' <summary>
    ''' Each shortcut property keeps its text in _shortcuts under its own short key. Save and Load
    ''' use the property name instead, for example ShortcutKey_RepollSlide, so the short keys never
    ''' reach the file.
    ''' </summary>
    Public Property ShortcutKey_RepollSlide As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_RepollSlide, SyraTix.iTTTPAWSettings.ShortcutKey_RepollSlide
        Get
            Return GetShortcut("RepollSlide")
        End Get
        Set(ByVal value As String)
            SetShortcut("RepollSlide", value)
        End Set
    End Property

    Public Property ShortcutKey_ShowHideCountdownTimer As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ShowHideCountdownTimer, SyraTix.iTTTPAWSettings.ShortcutKey_ShowHideCountdownTimer
        Get
            Return GetShortcut("ShowHideCountdownTimer")
        End Get
        Set(ByVal value As String)
            SetShortcut("ShowHideCountdownTimer", value)
        End Set
    End Property

    ''' <summary>
    ''' This is the only shortcut that also implements the self-paced interface.
    ''' </summary>
    Public Property ShortcutKey_PlayPauseCountdownTimer As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_PlayPauseCountdownTimer, SyraTix.iTTTPAWSettings.ShortcutKey_PlayPauseCountdownTimer, TorleVia.ITTTKSettings.ShortcutKey_PlayPauseCountdownTimer
        Get
            Return GetShortcut("PlayPauseCountdownTimer")
        End Get
        Set(ByVal value As String)
            SetShortcut("PlayPauseCountdownTimer", value)
        End Set
    End Property

    Public Property ShortcutKey_ShowHideResponseGrid As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ShowHideResponseGrid, SyraTix.iTTTPAWSettings.ShortcutKey_ShowHideResponseGrid
        Get
            Return GetShortcut("ShowHideResponseGrid")
        End Get
        Set(ByVal value As String)
            SetShortcut("ShowHideResponseGrid", value)
        End Set
    End Property

    Public Property ShortcutKey_ShowHideConnectionInfo As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ShowHideConnectionInfo, SyraTix.iTTTPAWSettings.ShortcutKey_ShowHideConnectionInfo
        Get
            Return GetShortcut("ShowHideConnectionInfo")
        End Get
        Set(ByVal value As String)
            SetShortcut("ShowHideConnectionInfo", value)
        End Set
    End Property

    Public Property ShortcutKey_ShowHideChart As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ShowHideChart, SyraTix.iTTTPAWSettings.ShortcutKey_ShowHideChart
        Get
            Return GetShortcut("ShowHideChart")
        End Get
        Set(ByVal value As String)
            SetShortcut("ShowHideChart", value)
        End Set
    End Property

    Public Property ShortcutKey_ShowHidePresentationWindow As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ShowHidePresentationWindow, SyraTix.iTTTPAWSettings.ShortcutKey_ShowHidePresentationWindow
        Get
            Return GetShortcut("ShowHidePresentationWindow")
        End Get
        Set(ByVal value As String)
            SetShortcut("ShowHidePresentationWindow", value)
        End Set
    End Property

    Public Property ShortcutKey_ShowHideShowbar As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ShowHideShowbar, SyraTix.iTTTPAWSettings.ShortcutKey_ShowHideShowbar
        Get
            Return GetShortcut("ShowHideShowbar")
        End Get
        Set(ByVal value As String)
            SetShortcut("ShowHideShowbar", value)
        End Set
    End Property

    Public Property ShortcutKey_StartStopPolling As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_StartStopPolling, SyraTix.iTTTPAWSettings.ShortcutKey_StartStopPolling
        Get
            Return GetShortcut("StartStopPolling")
        End Get
        Set(ByVal value As String)
            SetShortcut("StartStopPolling", value)
        End Set
    End Property

    Public Property ShortcutKey_ToggleResponses As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ToggleResponses, SyraTix.iTTTPAWSettings.ShortcutKey_ToggleResponses
        Get
            Return GetShortcut("ToggleResponses")
        End Get
        Set(ByVal value As String)
            SetShortcut("ToggleResponses", value)
        End Set
    End Property

    ''' <summary>
    ''' The Anywhere member is spelled with a lower-case s. Visual Basic names are case-insensitive,
    ''' so it still binds to this property.
    ''' </summary>
    Public Property ShortcutKey_ToggleAttendance As String Implements PPTAddInShowbar.iTTTPSettings.ShortcutKey_ToggleAttendance, SyraTix.iTTTPAWSettings.shortcutKey_ToggleAttendance
        Get
            Return GetShortcut("ToggleAttendance")
        End Get
        Set(ByVal value As String)
            SetShortcut("ToggleAttendance", value)
        End Set
    End Property
#End Region

#Region "Anywhere polling"
    Public Property DisplayConnectionInfo As Boolean = True Implements SyraTix.iTTTPAWSettings.DisplayConnectionInfo
    Public Property ShowBarExpanded As Boolean = True Implements SyraTix.iTTTPAWSettings.ShowBarExpanded
    Public Property IncludeScreenshots As Boolean = False Implements SyraTix.iTTTPAWSettings.IncludeScreenshots
    Public Property ShowStatusItem As Boolean = True Implements SyraTix.iTTTPAWSettings.ShowStatusItem
    Public Property ShowBalloonTip As Boolean = True Implements SyraTix.iTTTPAWSettings.ShowBalloonTip
    ''' <summary>
    ''' Fonts are saved and loaded through the Font type converter as invariant text. Each settings
    ''' object starts with its own Font instances.
    ''' </summary>
    Public Property DefaultQuestionFont As Font = New Font("Verdana", 12) Implements SyraTix.iTTTPAWSettings.DefaultQuestionFont
    Public Property DefaultAnswerFont As Font = New Font("Verdana", 12) Implements SyraTix.iTTTPAWSettings.DefaultAnswerFont
    Public Property DefaultAnswersCount As Integer = 4 Implements SyraTix.iTTTPAWSettings.DefaultAnswersCount
    Public Property DefaultResponseLimit As Integer = 1 Implements SyraTix.iTTTPAWSettings.DefaultResponseLimit
    Public Property DefaultAllowDuplicates As Boolean = False Implements SyraTix.iTTTPAWSettings.DefaultAllowDuplicates
    Public Property DisplayChartMenu As Boolean = True Implements SyraTix.iTTTPAWSettings.DisplayChartMenu
    Public Property DefaultResultsDisplay As SyraTix.iTTTPAWSettings.TTResultsDisplay = SyraTix.iTTTPAWSettings.TTResultsDisplay.CHART Implements SyraTix.iTTTPAWSettings.DefaultResultsDisplay
    ''' <summary>
    ''' These four have no initializer, so they start at their enum's zero value until Load sets
    ''' them.
    ''' </summary>
    Public Property AWParticipantInfo_FastestResponders As SyraTix.iTTTPAWSettings.TTParticipantInfo Implements SyraTix.iTTTPAWSettings.ParticipantInfo_FastestResponders
    Public Property AWParticipantInfo_ParticipantScores As SyraTix.iTTTPAWSettings.TTParticipantInfo Implements SyraTix.iTTTPAWSettings.ParticipantInfo_ParticipantScores
    Public Property AWScoreCalculation_ParticipantScores As SyraTix.iTTTPAWSettings.TTScoreCalculation Implements SyraTix.iTTTPAWSettings.ScoreCalculation_ParticipantScores
    Public Property AWScoreCalculation_TeamScores As SyraTix.iTTTPAWSettings.TTScoreCalculation Implements SyraTix.iTTTPAWSettings.ScoreCalculation_TeamScores
    Public Property IncludeTeamPointsLessThanOne As Boolean = True Implements SyraTix.iTTTPAWSettings.IncludeTeamPointsLessThanOne
    Public Property AWCountdownTimer As Boolean = False Implements SyraTix.iTTTPAWSettings.CountdownTimer
    Public Property QuickPollFontFamily As String = "Verdana" Implements SyraTix.iTTTPAWSettings.QuickPollFontFamily
    Public Property QuickPollFontSize As Integer = 12 Implements SyraTix.iTTTPAWSettings.QuickPollFontSize
    Public Property ShowQuestionList As Boolean = True Implements SyraTix.iTTTPAWSettings.ShowQuestionList
    Public Property ShowPresentationWindow As Boolean = True Implements SyraTix.iTTTPAWSettings.ShowPresentationWindow
#End Region

#Region "Self-paced polling"
    ''' <summary>
    ''' Kept apart from EnforceParticipantList; the self-paced form reads this one when it opens
    ''' polling.
    ''' </summary>
    Public Property TKEnforceParticipantList As Boolean = False Implements TorleVia.ITTTKSettings.TKEnforceParticipantList
    Public Property ShowLoginWindow As Boolean = True Implements TorleVia.ITTTKSettings.ShowLoginWindow
    ''' <summary>The self-paced login mode (0 off, 1 required keeping the previous ID, 2 required clearing it).</summary>
    Public Property TKUserIDLogin As Integer = 0 Implements TorleVia.ITTTKSettings.UserIDLogin
    ''' <summary>The settings section's checkbox: on keeps a chosen mode (else 1), off is mode 0.</summary>
    Public Property UserIDLogin As Boolean
        Get
            Return TKUserIDLogin <> 0
        End Get
        Set(ByVal value As Boolean)
            ' True keeps a mode that is already non-zero and otherwise sets 1; False sets 0.
            ' Example: with mode 2, True leaves 2, and False gives 0. Both properties are saved.
            ' Because this setter acts only on a change, a file with TKUserIDLogin 2 and
            ' UserIDLogin True ends at mode 2 whichever element is read first.
            If value <> UserIDLogin Then TKUserIDLogin = If(value, 1, 0)
        End Set
    End Property
    Public Property TKTimeLimit As TorleVia.ITTTKSettings.TimeLimit = TorleVia.ITTTKSettings.TimeLimit.NONE Implements TorleVia.ITTTKSettings.TKTimeLimit
    Public Property TKHours As Integer = 0 Implements TorleVia.ITTTKSettings.TKHours
    Public Property TKMinutes As Integer = 30 Implements TorleVia.ITTTKSettings.TKMinutes
    Public Property TestComplete As TorleVia.ITTTKSettings.TestEndMessage = TorleVia.ITTTKSettings.TestEndMessage.NONE Implements TorleVia.ITTTKSettings.TestComplete
    Public Property CustomTestCompleteMessage As String = "" Implements TorleVia.ITTTKSettings.CustomTestCompleteMessage
    Public Property PromptDisplayMessage As Boolean = False Implements TorleVia.ITTTKSettings.PromptDisplayMessage
#End Region

#Region "Messaging, LMS, user controls, results manager"
    Public Property RecipientColumnWidth As Integer = 150 Implements TTMessaging.iTTMessageSettings.RecipientColumnWidth
    Public Property ZoomLevel As Double = 1 Implements TTMessaging.iTTMessageSettings.ZoomLevel
    Public Property ShowParticipantEvents As Boolean = True Implements TTMessaging.iTTMessageSettings.ShowParticipantEvents
    Public Property UpdateActiveParticipantsOnly As Boolean = False Implements ELLEREN.iELLERENSettings.UpdateActiveParticipantsOnly
    Public Property AllowHTTPCalls As Boolean = False Implements ELLEREN.iELLERENSettings.AllowHTTPCalls
    Public Property LMSServicesUseTLS11 As Boolean = False Implements ELLEREN.iELLERENSettings.LMSServicesUseTLS11
    Public Property LMSServicesUseTLS12 As Boolean = True Implements ELLEREN.iELLERENSettings.LMSServicesUseTLS12
    Public Property AttendanceFontSize As Integer = 12 Implements TTUserControls.iTTUserControlSettings.AttendanceFontSize
    Public Property RegistrationParticipantsPerPage As Integer = 20 Implements TTUserControls.iTTUserControlSettings.RegistrationParticipantsPerPage
    ''' <summary>
    ''' None of these Show and Expand flags implements an interface. They are reached only through
    ''' TCSettings, and they are persisted like the other public writable properties.
    ''' </summary>
    Public Property ShowRemovedList As Boolean = False
    Public Property ShowAttendanceColumn As Boolean = True
    Public Property ShowAttendanceColumnPerSession As Boolean = False
    Public Property ShowAttendancePossibleColumn As Boolean = False
    Public Property ShowBenchmarkColumns As Boolean = False
    Public Property ShowPerformanceColumn As Boolean = True
    Public Property ShowPerformanceColumnPerSession As Boolean = False
    Public Property ShowPerformanceIndexColumn As Boolean = False
    Public Property ShowPerformancePossibleColumn As Boolean = False
    Public Property ShowPossibleColumn As Boolean = True
    Public Property ExpandAssignDevice As Boolean = True
    Public Property ExpandAttendance As Boolean = True
    Public Property ExpandBenchmark As Boolean = True
    Public Property ExpandGEOverview As Boolean = True
    Public Property ExpandGEParticipantInfo As Boolean = True
    Public Property ExpandGESession As Boolean = True
    Public Property ExpandGESessionUnassigned As Boolean = True
    Public Property ExpandGroups As Boolean = True
    Public Property ExpandNoDevice As Boolean = True
    Public Property ExpandParticipantDevices As Boolean = True
    Public Property ExpandParticipantInfo As Boolean = True
    Public Property ExpandParticipantOverview As Boolean = True
    Public Property ExpandSessionAttendance As Boolean = True
    Public Property ExpandSessionPerformance As Boolean = True
    Public Property ExpandSubmittedInfo As Boolean = True
    Public Property ExpandViewOptions As Boolean = True
#End Region

#Region "Language"
    ''' <summary>Remembers the language the program started with and hands its code to the response sources.</summary>
    Public Sub SetCurrentLanguage()
        ' Records the Language setting at the time of the call. LanguageChanged compares against
        ' this value later.
        _languageAtStart = Language
        ' The code comes from the thread's UI culture, not from Language: a culture of de-DE gives
        ' "de". LanguageCode is a saved property, so the next Save writes this code.
        LanguageCode = Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
    End Sub

    ''' <summary>True once the language was changed after start (it takes effect at the next start).</summary>
    Public ReadOnly Property LanguageChanged As Boolean
        Get
            ' Example: Language was "default" when SetCurrentLanguage ran and has since been set
            ' to another value, so this returns True.
            Return _languageAtStart IsNot Nothing AndAlso _languageAtStart <> Language
        End Get
    End Property

    Public Shared Function GetFontFamilies() As String()
        ' A fixed list, rebuilt as a new array on each call, so callers can change their copy
        ' freely.
        Return {"Arial", "Arial Black", "Calibri", "Comic Sans MS", "Courier New", "Georgia", "Gulim", "Impact", "Lucida Console",
                "Lucida Sans Unicode", "MS PGothic", "MS PMincho", "MS Sans Serif", "Palatino", "Tahoma", "Times New Roman", "Trebuchet MS", "Verdana"}
    End Function

    Public Shared Function GetFontSizes() As String()
        ' Sizes are strings, ready to fill a list control without conversion.
        Return {"8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "26", "28", "32", "36", "40", "44", "48", "54", "60", "66", "72"}
    End Function
#End Region

#Region "Windows"
    Public Function EXECPATH() As String Implements PPTAddInShowbar.iTTTPSettings.EXECPATH, SyraTix.iTTTPAWSettings.EXECPATH
        ' The folder of the running program, not the folder of the settings file.
        Return My.Application.Info.DirectoryPath
    End Function

    Public Sub SaveFormLocation(ByVal oForm As Form) Implements PPTAddInShowbar.iTTTPSettings.SaveFormLocation, SyraTix.iTTTPAWSettings.SaveFormLocation, TorleVia.ITTTKSettings.SaveFormLocation,
            TTMessaging.iTTMessageSettings.SaveFormLocation, TTUserControls.iTTUserControlSettings.SaveFormLocation
        ' A minimised or maximised window is not recorded, so the last normal-state bounds stay
        ' stored.
        If oForm.WindowState <> FormWindowState.Normal Then Return
        ' Example: Left 100, Top 50, Width 800, Height 600 are stored as "100;50;800;600". The
        ' text stays in memory until the next Save writes it.
        _formLocations(oForm.Name) = String.Join(";", oForm.Left, oForm.Top, oForm.Width, oForm.Height)
    End Sub

    ''' <summary>Puts a form back where it was saved, if that place is still on a screen.</summary>
    Public Sub LoadFormLocation(ByVal oForm As Form) Implements PPTAddInShowbar.iTTTPSettings.LoadFormLocation, SyraTix.iTTTPAWSettings.LoadFormLocation, TorleVia.ITTTKSettings.LoadFormLocation,
            TTMessaging.iTTMessageSettings.LoadFormLocation, TTUserControls.iTTUserControlSettings.LoadFormLocation
        Dim sValue As String = Nothing
        ' A form with no saved entry keeps the placement it already has.
        If Not _formLocations.TryGetValue(oForm.Name, sValue) Then Return
        ' The four numbers are read in SaveFormLocation's order: left, top, width, height.
        Dim n As Integer() = sValue.Split(";"c).Select(Function(s) CInt(s)).ToArray()
        Dim rect As New Rectangle(n(0), n(1), n(2), n(3))
        ' Partly visible is enough. Bounds saved on a monitor that is no longer attached, such as
        ' a left of -2000 with nothing there, intersect no working area, so the form keeps its
        ' default place.
        If Screen.AllScreens.Any(Function(s) s.WorkingArea.IntersectsWith(rect)) Then
            ' Without Manual, Windows Forms applies its own start position when the form is shown
            ' and ignores the bounds set here.
            oForm.StartPosition = FormStartPosition.Manual
            oForm.Bounds = rect
        End If
    End Sub

    ''' <summary>
    ''' Lets other code trigger ApplyAll, because Visual Basic allows only the declaring class to
    ''' raise an event.
    ''' </summary>
    Public Sub RaiseApplyAll(ByVal Setting As String, ByVal Value As String)
        RaiseEvent ApplyAll(Setting, Value)
    End Sub

    Public Sub DisplaySettings() Implements PPTAddInShowbar.iTTTPSettings.DisplaySettings, SyraTix.iTTTPAWSettings.DisplaySettings, TorleVia.ITTTKSettings.DisplaySettings
        ' All three interfaces open the same settings dialog at the software section.
        ShowSettings(frmSettings.SettingSection.SOFTWARE)
    End Sub

    Public Sub DisplayHardwareSettings() Implements PPTAddInShowbar.iTTTPSettings.DisplayHardwareSettings
        ' Both this method and DisplayConnectionInfoSettings open the connections section.
        ShowSettings(frmSettings.SettingSection.CONNECTIONS)
    End Sub

    Public Sub DisplayConnectionInfoSettings()
        ShowSettings(frmSettings.SettingSection.CONNECTIONS)
    End Sub

    Private Sub ShowSettings(ByVal eSection As frmSettings.SettingSection)
        ' The dialog is modal. Using disposes it as soon as ShowDialog returns.
        Using oForm As New frmSettings
            oForm.SelectedSection = eSection
            oForm.ShowDialog()
        End Using
    End Sub

    Public Sub DisplayAbout() Implements PPTAddInShowbar.iTTTPSettings.DisplayAbout
        Using oForm As New frmAbout
            oForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>Without a valid licence the saved account session is asked again (the account server decides); nothing here grants one.</summary>
    Public Sub LicenseCheck() Implements PPTAddInShowbar.iTTTPSettings.LicenseCheck
        If Not Turning.Repository.UserAccount.HasValidLicense Then
            Try
                VelviTra.LorviLor.LoginWithCookie()
            Catch ex As Exception
                ' A failure is only logged, so the licence state stays whatever it was before the
                ' call.
                Turning.Repository.TTLog.LogMessage("TCSettings.LicenseCheck", ex.Message)
            End Try
        End If
    End Sub
#End Region

#Region "File"
    Public Sub SetPath(ByVal sPath As String)
        ' Sets only the target of Save; no file is read.
        _SettingsPath = sPath
    End Sub

    ''' <summary>
    ''' Reads the file at sPath. With bAllUsers the file is the all-users copy: its values are read, and saving goes to
    ''' the user's own settings file.
    ''' </summary>
    Public Sub Load(ByVal sPath As String, Optional ByVal bAllUsers As Boolean = False)
        ' With bAllUsers, values are read from sPath but saving targets
        ' ApplicationData\TTRepository\.settings. The path is set before the file is checked, so
        ' it holds even when the file is missing or unreadable.
        _SettingsPath = If(bAllUsers, Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TTRepository", ".settings"), sPath)
        ' A missing file leaves every setting at its default.
        If Not File.Exists(sPath) Then Return
        Dim oXML As New XmlDocument
        Try
            ' A file that is not well-formed XML is ignored as a whole; all defaults stay.
            oXML.Load(sPath)
        Catch ex As Exception
            Return
        End Try
        ' Each child element of the root is handled on its own, so one bad value does not stop the
        ' rest from loading.
        For Each oNode As XmlNode In oXML.DocumentElement.ChildNodes
            ' Comments and text between elements are skipped.
            If TypeOf oNode Is XmlElement Then
                Try
                    LoadValue(DirectCast(oNode, XmlElement))
                Catch ex As Exception
                    ' A value that no longer fits its setting keeps the default.
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each element name is a property name, a property name plus "." and an array index, or
    ''' FormLocation.
    ''' </summary>
    Private Sub LoadValue(ByVal oElement As XmlElement)
        Dim sName As String = oElement.Name
        Dim sValue As String = oElement.InnerText
        Select Case sName
            Case "FormLocation"
                ' Keyed by the name attribute. A later FormLocation with the same name overwrites
                ' the earlier one.
                _formLocations(oElement.GetAttribute("name")) = sValue
                Return
        End Select
        Dim iIndex As Integer = -1
        If sName.Contains(".") Then
            ' Example: "ReceiverChannels.3" gives index 3 and property name "ReceiverChannels". A
            ' suffix that is not a number makes CInt throw, and the element is skipped by Load's
            ' catch.
            iIndex = CInt(sName.Split("."c)(1))
            sName = sName.Split("."c)(0)
        End If
        ' Reflection lookup by name is case-sensitive here. An element whose name matches no
        ' public property, such as a setting no longer defined, finds Nothing and is ignored.
        Dim oProp As Reflection.PropertyInfo = Me.GetType.GetProperty(sName, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
        ' Uses the same filter as Save: read-only properties and the indexed Item property are
        ' never loaded.
        If oProp Is Nothing OrElse Not oProp.CanWrite OrElse oProp.GetIndexParameters.Length > 0 Then Return
        If oProp.PropertyType.IsArray Then
            Dim oArray As Array = DirectCast(oProp.GetValue(Me), Array)
            ' Writes into the current array in place, keeping its length. With the default ten
            ' channels, "ReceiverChannels.10" throws and is skipped. An array element with no
            ' index (-1) is skipped the same way.
            oArray.SetValue(FromText(sValue, oProp.PropertyType.GetElementType), iIndex)
        ElseIf oProp.PropertyType Is GetType(ProxyInfo) Then
            ' The ProxyInfo object is not replaced; it parses the saved text itself.
            ProxyInfo.Load(sValue)
        Else
            ' SetValue goes through the property setter. A loaded value that differs therefore
            ' raises the same events as setting it in code, for example on the shortcut keys and
            ' the presenter settings.
            oProp.SetValue(Me, FromText(sValue, oProp.PropertyType))
        End If
    End Sub

    Private Shared Function FromText(ByVal sValue As String, ByVal oType As Type) As Object
        ' Enums are read from numbers, so "2" gives member 2. Enum.ToObject does not check that a
        ' member exists, while text such as "Prompt" fails in CLng and the default stays.
        If oType.IsEnum Then Return [Enum].ToObject(oType, CLng(sValue))
        ' Invariant conversion makes the file independent of the user's culture: a Double saved as
        ' "1.5" reads back as 1.5 even where the comma is the decimal separator.
        Return TypeDescriptor.GetConverter(oType).ConvertFromInvariantString(sValue)
    End Function

    Private Shared Function ToText(ByVal oValue As Object) As String
        ' A Nothing value is saved as an empty string, so a String property set to Nothing reads
        ' back as "".
        If oValue Is Nothing Then Return ""
        ' Example: ImportAction.Prompt is written as "2". FromText reverses this.
        If oValue.GetType.IsEnum Then Return CLng(oValue).ToString(Globalization.CultureInfo.InvariantCulture)
        Return TypeDescriptor.GetConverter(oValue.GetType).ConvertToInvariantString(oValue)
    End Function

    ''' <summary>Writes every setting to the settings file (elements named after the properties; enums as numbers).</summary>
    Public Sub Save()
        ' Before Load or SetPath has given a path, Save writes nothing and reports nothing.
        If String.IsNullOrEmpty(_SettingsPath) Then Return
        Try
            Dim sDir As String = Path.GetDirectoryName(_SettingsPath)
            ' GetDirectoryName yields "" for a bare file name. In that case no folder is created,
            ' and the file goes to the current directory.
            If sDir <> "" AndAlso Not Directory.Exists(sDir) Then Directory.CreateDirectory(sDir)
            Dim oSettings As New XmlWriterSettings With {.Indent = True}
            ' The whole file is rewritten on every Save; nothing from the previous file is merged
            ' in.
            Using oWriter As XmlWriter = XmlWriter.Create(_SettingsPath, oSettings)
                oWriter.WriteStartElement("Settings")
                ' Only public instance properties are written. Fields are not, including
                ' _SettingsPath and the shortcut dictionary, which reaches the file through the
                ' ShortcutKey properties. Load finds each element by name, so the order of
                ' properties does not matter.
                For Each oProp As Reflection.PropertyInfo In Me.GetType.GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                    ' Skips read-only properties such as IsAdmin, AWChartColors, TableFont and
                    ' LanguageChanged, plus the indexed Item property, matching the filter in
                    ' LoadValue.
                    If Not oProp.CanWrite OrElse oProp.GetIndexParameters.Length > 0 Then Continue For
                    Dim oValue As Object = oProp.GetValue(Me)
                    If oProp.PropertyType.IsArray Then
                        Dim oArray As Array = DirectCast(oValue, Array)
                        For i As Integer = 0 To oArray.Length - 1
                            ' One element per array slot, for example ReceiverChannels.0 to
                            ' ReceiverChannels.9, each holding the slot's number as text.
                            oWriter.WriteElementString(oProp.Name & "." & i, ToText(oArray.GetValue(i)))
                        Next
                    ElseIf oProp.PropertyType Is GetType(ProxyInfo) Then
                        ' ProxyInfo writes its own text. LoadValue hands that text back to
                        ' ProxyInfo.Load.
                        oWriter.WriteElementString(oProp.Name, ProxyInfo.Save())
                    Else
                        oWriter.WriteElementString(oProp.Name, ToText(oValue))
                    End If
                Next
                ' Form locations follow the properties, one FormLocation element each, with the
                ' form name as an attribute.
                For Each oPair In _formLocations
                    oWriter.WriteStartElement("FormLocation")
                    oWriter.WriteAttributeString("name", oPair.Key)
                    oWriter.WriteString(oPair.Value)
                    oWriter.WriteEndElement()
                Next
                oWriter.WriteEndElement()
            End Using
        Catch ex As Exception
            ' Any failure is logged and Save returns normally, so callers such as AdminLock go on
            ' without an exception.
            Turning.Repository.TTLog.LogMessage("TCSettings.Save", ex.Message)
        End Try
    End Sub

    Public Sub ClearSettingsFile()
        ' Only the file is deleted. The values in memory remain, and the next Save writes them to
        ' the same path again.
        If Not String.IsNullOrEmpty(_SettingsPath) AndAlso File.Exists(_SettingsPath) Then File.Delete(_SettingsPath)
    End Sub
#End Region

End Class
