' Holds the add-in's user settings as public properties and fills them from an XML string whose
' child element names match the property names. Load parses the XML and passes the root to
' ReflectionLoad, which sets each matching property by reflection. Load then passes UseNewUI to
' two UI components and refreshes the settings pane, but only on the first load. The task-pane
' position lives in a private nested object and is exposed as a semicolon-separated string, so it
' loads like any other string property. SaveSettings and SaveTaskPaneSettings send a few values
' back through the pipe client when one exists.
Imports System.ComponentModel

Public Class TTTPSettings
    ''' <summary>
    ''' Enum values are stored in the settings XML as plain integers (ReflectionLoad converts them
    ''' with CInt), so renumbering a member changes what existing stored settings mean.
    ''' </summary>
    Public Enum ChartType
        CHART_2D = 0
        CHART_3D = 1
        VERTICAL = 2
        HORIZONTAL = 3
        PIE_3D = 4
        PIE_DISTRIBUTED = 5
        OFFSET = 6
        DOUGHNUT = 7
        RESPONSES_ONLY = 8
    End Enum

    Public Enum CountdownLocations
        TOP_LEFT = 0
        BOTTOM_LEFT = 1
        BOTTOM_RIGHT = 2
    End Enum

    Public Enum CountdownSizes
        SMALL = 0
        MEDIUM = 1
        LARGE = 2
    End Enum

    Public Enum ScoreCalculation
        CUMULATIVE = 0
        QUESTION = 1
    End Enum

    Public Enum DataValueFormat
        ''' <summary>
        ''' NONE is -1 so that the percentage formats can use 0 to 2, matching their number of
        ''' decimals.
        ''' </summary>
        NONE = -1
        PER_0_DEC = 0
        PER_1_DEC = 1
        PER_2_DEC = 2
        ABS_COUNT = 3
    End Enum

    Public Enum LabelFormat
        TEXT = 0
        BULLETS = 1
    End Enum

    Public Enum ParticipantInfo
        NAME = 0
        DEVICE_ID = 1
        USER_ID = 2
    End Enum

    Public Enum PromptTypes
        NONE = 0
        BEVEL = 1
        EXPLOSION = 2
        SPEECH = 3
        MARQUIS = 4
    End Enum

    Public Enum ResponseDivisor
        RESPONDERS = 0
        RESPONSES = 1
        PARTICIPANTS = 2
    End Enum

    Public Enum ResultsDisplayType
        AFTER = 0
        DURING = 1
    End Enum

    Public Enum ResponseWareRendering
        SLIDE_EXPORT = 0
        SCREEN_IMAGE = 1
        WINDOW_IMAGE = 2
    End Enum

    Public Enum TPChartColorType
        POWERPOINT_SCHEME = 0
        DEFINED = 1
        CORRECT_INCORRECT = 2
    End Enum

    ''' <summary>
    ''' Holds the task-pane position and size. The field initialisers are the defaults that stay in
    ''' place until a valid string is loaded.
    ''' </summary>
    Private Class TPTaskPaneLocation
        Public _name As String = ""
        Public _top As Integer = 200
        Public _left As Integer = 0
        Public _height As Integer = 600
        Public _width As Integer = 223

        ''' <summary>
        ''' Produces name;top;left;height;width, for example ";200;0;600;223" for a fresh instance
        ''' with an empty name. LoadSetting reads the same order back.
        ''' </summary>
        Public Function SaveSetting() As String
            Return _name & ";" & CStr(_top) & ";" & CStr(_left) & ";" & CStr(_height) & ";" & CStr(_width)
        End Function

        ''' <summary>
        ''' Strings that do not split into exactly five items are ignored, so a name that itself
        ''' contains ";" also prevents loading. Fields are assigned in order inside the Try. If a
        ''' number fails to convert, the fields before it keep their new values and the rest keep
        ''' their old ones.
        ''' </summary>
        Public Sub LoadSetting(sData As String)
            Dim sItems As String() = Split(sData, ";")
            If sItems.Count = 5 Then
                Try
                    _name = sItems(0)
                    _top = CInt(sItems(1))
                    _left = CInt(sItems(2))
                    _height = CInt(sItems(3))
                    _width = CInt(sItems(4))
                Catch
                End Try
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Ten chart colour entries, indexes 0 to 9. The constructor fills them and the default
    ''' property guards access to them.
    ''' </summary>
    Private _TPChartColors(9) As Integer
    Private _TaskPaneLocation As New TPTaskPaneLocation
    ''' <summary>
    ''' With no initialiser this starts as POWERPOINT_SCHEME (0) until a setting overrides it.
    ''' </summary>
    Public Property ChartColorType As TPChartColorType
    Public Property DefinedLabelColor As Integer = 1
    Private _HasLoaded As Boolean = False

    ''' <summary>
    ''' Exposes the nested location object as a string, so ReflectionLoad can set it from an element
    ''' named TaskPaneLocation through the String branch.
    ''' </summary>
    Public Property TaskPaneLocation() As String
        Get
            Return _TaskPaneLocation.SaveSetting
        End Get
        Set(ByVal sValue As String)

            _TaskPaneLocation.LoadSetting(sValue)
        End Set
    End Property

    ''' <summary>
    ''' Being the Default property, it lets callers write settings(i). Writes outside 0 to 9 are
    ''' dropped silently. Reads outside that range return 16 instead of throwing.
    ''' </summary>
    Default Public Property TPChartColors(Index As Integer) As Integer
        Set(value As Integer)
            If Index > -1 AndAlso Index < 10 Then _TPChartColors(Index) = value
        End Set
        Get
            Dim iColor As Integer = 16
            If Index > -1 AndAlso Index < 10 Then iColor = _TPChartColors(Index)
            Return iColor
        End Get
    End Property

    Public Property AddInAlwaysLoaded As Boolean
    Public Property UseSecondaryMonitor As Boolean
    Public Property IsDebugMode As Boolean
    ''' <summary>
    ''' Load copies this flag into two other UI components after every load, so changing it here
    ''' alone does not reach them.
    ''' </summary>
    Public Property UseNewUI As Boolean = False
    Public Property SendNonPollingSlides As Boolean = True


    Public Property TPChartType As ChartType

    Public Property TPChartLabelFormat As LabelFormat

    Public Property TPChartValueFormat As DataValueFormat

    Public Property TPResponseDivisor As ResponseDivisor

    Public Property TPShowResults As Boolean

    Public Property TPAutoFormatChart As Boolean

    Public Property ResultsDisplay As ResultsDisplayType

    ''' <summary>
    ''' The type comes from another class. ReflectionLoad only fills it if that type is an enum with
    ''' an Int32 or Int64 underlying type, or one of the simple types it handles.
    ''' </summary>
    Public Property CountdownTimer As TPCountdownTimer.TpCountdownType

    Public Property CountdownSound As String

    ' Response Ware settings
    Public Property ResponseWareRender As ResponseWareRendering = ResponseWareRendering.SLIDE_EXPORT

    Public Property ResponseWareTextOnly As Boolean

    Public Property AllowDuplicates As Boolean

    Public Property AllOrNothingScoring As Boolean

    Public Property AcceptFirstResponseOnly As Boolean

    Public Property DefaultBulletStyle As Lorvonia.TTSessionLibrary.TTBulletStyle

    Public Property DefaultCountdownTime As Integer

    Public Property DefaultCorrectPointValue As Double

    Public Property DefaultIncorrectPointValue As Double

    Public Property TPResponseGrid As Boolean
    Public Property TPResponseGridType As Lorvonia.TTSessionLibrary.TTQuestion.TTResponseGrid

    Public Property MultipleResponses As Boolean

    Public Property ResponseLimit As Integer

    Public Property AutoAdvanceAfterObjects As Boolean

    Public Property AutoOpenPolling As Boolean

    Public Property PromptType As PromptTypes = PromptTypes.NONE

    Public Property PromptMessage As String = ""

    Public Property DisplayCorrectRespondersOnly As Boolean

    Public Property ParticipantInfo_FastestResponders As ParticipantInfo

    Public Property ParticipantCount_FastestResponders As Integer

    Public Property ParticipantInfo_ParticipantScores As ParticipantInfo

    Public Property ParticipantCount_ParticipantScores As Integer

    Public Property ScoreCalculation_ParticipantScores As ScoreCalculation

    Public Property TeamDisplayCount As Integer

    Public Property IncludeTeamsWithNegativePoints As Boolean

    Public Property ScoreCalculation_TeamScores As ScoreCalculation

    Public Property RacingWinnerBoard As Boolean

    Public Property AnimatedImage As String

    Public Property IncludePPPresentation As Boolean

    Public Property SelectDraleZaTab As Boolean

    ''' <summary>
    ''' Any failure, such as malformed XML, is swallowed, and the current values are kept. LoadXml
    ''' runs first, so a parse error skips every later step, including shortcut key setup and the
    ''' pane refresh.
    ''' </summary>
    Public Sub Load(sSettings As String)
        Dim oXML As New Xml.XmlDocument

        Try
            oXML.LoadXml(sSettings)
            ' FirstChild is treated as the settings root, and its child elements are the
            ' individual settings.
            ReflectionLoad(oXML.FirstChild)
            ' Runs after ReflectionLoad so that the shortcut key strings just loaded are in place.
            TPShortcutKeys.Initialize()
            CYVIRO.TTStyle.IsNewUI = Me.UseNewUI
            TurningControls.Branding.UseNewUI = Me.UseNewUI
            ' The flag is set before the pane update, so later calls to Load never refresh the
            ' pane, even if no pane existed on the first call.
            If _HasLoaded = False Then
                _HasLoaded = True
                Dim oPane As PPTAddinTaskPane = Common.questionSettingsPane
                If oPane IsNot Nothing Then
                    oPane.UpdateSettingsPane()
                End If
            End If
        Catch
        End Try
    End Sub

#Region "Shortcut Keys"

    ' Stores a string that represents the shortcut key combination

    Public Property ShortcutKey_RepollSlide As String
    ''' <summary>
    ''' Like every String property here, these are filled from elements of the same name by
    ''' ReflectionLoad, for example an element ShortcutKey_StartStopPolling.
    ''' </summary>
    Public Property ShortcutKey_ShowHideCountdownTimer As String
    Public Property ShortcutKey_PlayPauseCountdownTimer As String
    Public Property ShortcutKey_ShowHideResponseGrid As String
    Public Property ShortcutKey_ShowHideConnectionInfo As String
    Public Property ShortcutKey_ShowHideChart As String
    Public Property ShortcutKey_ShowHidePresentationWindow As String
    Public Property ShortcutKey_ShowHideShowbar As String
    Public Property ShortcutKey_StartStopPolling As String
    Public Property ShortcutKey_ToggleResponses As String
    Public Property ShortcutKey_ToggleAttendance As String

#End Region


#Region "task pane expander settings"
    ''' <summary>
    ''' SaveTaskPaneSettings sends these four flags along with the pane position, reading them from
    ''' g_oSettings rather than from this instance.
    ''' </summary>
    Public Property QuestionOptionsExpanded As Boolean = False
    Public Property ScoringOptionsExpanded As Boolean = False
    Public Property PollingOptionsExpanded As Boolean = False
    Public Property GroupingOptionsExpanded As Boolean = False
#End Region

#Region "iPad Presenter"
    Public Property EnableiPadPresenter As Boolean
    ''' <summary>
    ''' Loaded through the Int32 branch of ReflectionLoad, so non-numeric text leaves the previous
    ''' value in place.
    ''' </summary>
    Public Property IpadPresenterPort As Integer
    Public Property BonjourName As String
#End Region

    ' *** TPSuite Settings Here ***
    Public Property ResultSlide_HidePollingSlideResults As Boolean = True
    ''' <summary>
    ''' This value and ResultSlide_HidePollingSlideResults are the only two values SaveSettings
    ''' sends.
    ''' </summary>
    Public Property SuppressDemographicWarning As Boolean

    ''' <summary>
    ''' Does nothing when there is no pipe client. Otherwise it sends one UpdateSettings message
    ''' carrying the two values.
    ''' </summary>
    Public Sub SaveSettings()
        If g_oPipeClient IsNot Nothing Then
            Dim oMsg As Turning.TTNamedPipe.TTMessage = g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.UpdateSettings)
            oMsg.Value("suppressDemographicWarning") = Me.SuppressDemographicWarning
            oMsg.Value("resultSlideHidePollingSlideResults") = Me.ResultSlide_HidePollingSlideResults
            g_oPipeClient.SendMessage(oMsg)
        End If
    End Sub

    ''' <summary>
    ''' The name field is kept and only the geometry is copied from the pane. A message is sent only
    ''' when the serialized string changes, or when the caller forces it with SendingSettingsPanes.
    ''' For example, moving the pane from top 200 to 250 turns ";200;0;600;223" into
    ''' ";250;0;600;223" and triggers a send.
    ''' </summary>
    Public Sub SaveTaskPaneSettings(oTaskPane As PPTAddinTaskPane, Optional SendingSettingsPanes As Boolean = False)
        ' A snapshot is taken before the fields are overwritten, because comparing the two strings
        ' is the only change detection.
        Dim sOldSetting As String = _TaskPaneLocation.SaveSetting
        _TaskPaneLocation._top = oTaskPane.Top
        _TaskPaneLocation._left = oTaskPane.Left
        _TaskPaneLocation._height = oTaskPane.Height
        _TaskPaneLocation._width = oTaskPane.Width
        Dim sNewSetting As String = _TaskPaneLocation.SaveSetting

        If sOldSetting <> sNewSetting OrElse SendingSettingsPanes Then
            If g_oPipeClient IsNot Nothing Then
                Dim oMessage As Turning.TTNamedPipe.TTMessage = g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.UIPosition)
                oMessage.Value("TaskPaneLocation") = sNewSetting
                oMessage.Value("ScoringOptionsExpanded") = g_oSettings.ScoringOptionsExpanded
                oMessage.Value("QuestionOptionsExpanded") = g_oSettings.QuestionOptionsExpanded
                oMessage.Value("PollingOptionsExpanded") = g_oSettings.PollingOptionsExpanded
                oMessage.Value("GroupingOptionsExpanded") = g_oSettings.GroupingOptionsExpanded
                g_oPipeClient.SendMessage(oMessage)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each child element's name is looked up as a public property of this class. An optional ".n"
    ''' suffix gives an index for indexed properties. For example,
    ''' &lt;TPChartColors.3&gt;45&lt;/TPChartColors.3&gt; becomes the property TPChartColors with
    ''' index 3, goes through the Int32 branch and ends in the Default setter. Elements with no
    ''' matching property, or of a type not listed, are skipped.
    ''' </summary>
    Public Sub ReflectionLoad(oRoot As Xml.XmlNode)
        Dim oTypeConvert As TypeConverter = TypeDescriptor.GetConverter(GetType(Font))
        Dim oColorConvert As TypeConverter = TypeDescriptor.GetConverter(Color.White.GetType)

        Dim oTPColorsType As Type = Me.GetType
        Dim oPropInfos As Reflection.PropertyInfo() = oTPColorsType.GetProperties
        Dim oPropDetail As Reflection.PropertyInfo

        Try
            Dim sName As String = ""
            Dim iArrayIndex As Integer = 0

            For Each oChild As Xml.XmlNode In oRoot.ChildNodes
                Try
                    ' Reset for every node, so an index from a previous dotted name does not carry
                    ' over to a plain name.
                    iArrayIndex = -1
                    sName = oChild.Name
                    If sName.Contains(".") Then
                        ' Only the part after the first dot is used. A non-numeric suffix throws,
                        ' and the inner Catch skips just that node.
                        iArrayIndex = CInt(Split(sName, ".")(1))
                        sName = Split(sName, ".")(0)
                    End If
                    oPropDetail = oTPColorsType.GetProperty(sName)

                    If oPropDetail IsNot Nothing Then
                        ' Enums are set from their numeric text, chosen by the underlying type.
                        ' Enum names such as "DURING" fail CInt, so that node is skipped.
                        If oPropDetail.PropertyType.IsEnum Then
                            Dim enumType As String = [Enum].GetUnderlyingType(oPropDetail.PropertyType).Name
                            Select Case enumType
                                Case "Int32"
                                    oPropDetail.SetValue(Me, CInt(oChild.InnerText), Nothing)
                                Case "Int64"
                                    oPropDetail.SetValue(Me, CLng(oChild.InnerText), Nothing)
                                Case Else
                                    Application.DoEvents()
                            End Select
                        Else
                            ' Indexed branch: the index array is passed to SetValue. A plain
                            ' property given an index, or an indexed one given none, throws and is
                            ' skipped by the inner Catch.
                            If iArrayIndex > -1 Then
                                Select Case oPropDetail.PropertyType.Name
                                    Case "String"
                                        oPropDetail.SetValue(Me, oChild.InnerText, {iArrayIndex})
                                    Case "Int32"
                                        oPropDetail.SetValue(Me, CInt(oChild.InnerText), {iArrayIndex})
                                    Case "Int64"
                                        oPropDetail.SetValue(Me, CLng(oChild.InnerText), {iArrayIndex})
                                    Case "Double"
                                        oPropDetail.SetValue(Me, CDbl(oChild.InnerText), {iArrayIndex})
                                    Case "Boolean"
                                        oPropDetail.SetValue(Me, CBool(oChild.InnerText), {iArrayIndex})
                                    Case "Font"
                                        ' Fonts and colours are parsed from their string form with
                                        ' the converters created at the top of the method.
                                        oPropDetail.SetValue(Me, oTypeConvert.ConvertFromString(oChild.InnerText), {iArrayIndex})
                                    Case "Color"
                                        oPropDetail.SetValue(Me, oColorConvert.ConvertFromString(oChild.InnerText), {iArrayIndex})
                                    Case Else
                                        Application.DoEvents()
                                End Select
                            Else
                                Select Case oPropDetail.PropertyType.Name
                                    Case "String"
                                        oPropDetail.SetValue(Me, oChild.InnerText, Nothing)
                                    Case "Int32"
                                        oPropDetail.SetValue(Me, CInt(oChild.InnerText), Nothing)
                                    Case "Int64"
                                        oPropDetail.SetValue(Me, CLng(oChild.InnerText), Nothing)
                                    Case "Double"
                                        oPropDetail.SetValue(Me, CDbl(oChild.InnerText), Nothing)
                                    Case "Boolean"
                                        oPropDetail.SetValue(Me, CBool(oChild.InnerText), Nothing)
                                    Case "Font"
                                        oPropDetail.SetValue(Me, oTypeConvert.ConvertFromString(oChild.InnerText), Nothing)
                                    Case "Color"
                                        oPropDetail.SetValue(Me, oColorConvert.ConvertFromString(oChild.InnerText), Nothing)
                                    Case Else
                                        Application.DoEvents()
                                End Select

                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' The per-node Try keeps one bad value from stopping the rest of the elements
                    ' from loading.
                    Application.DoEvents()
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the ten default colour entries. Index 0 gets 3 and index 9 gets 55.
    ''' </summary>
    Public Sub New()
        ReDim _TPChartColors(9)
        _TPChartColors = {3, 6, 10, 45, 32, 50, 13, 4, 9, 55}
    End Sub

End Class
