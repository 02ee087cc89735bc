Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Localization
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("PPTAddin.Localization", GetType(Localization).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property AboutX() As String
            Get
                Return ResourceManager.GetString("AboutX", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AbsCount() As String
            Get
                Return ResourceManager.GetString("AbsCount", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AcceptableValue() As String
            Get
                Return ResourceManager.GetString("AcceptableValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Add() As String
            Get
                Return ResourceManager.GetString("Add", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AddQuestion() As String
            Get
                Return ResourceManager.GetString("AddQuestion", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AllowDuplicates() As String
            Get
                Return ResourceManager.GetString("AllowDuplicates", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AllPictures() As String
            Get
                Return ResourceManager.GetString("AllPictures", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Alt() As String
            Get
                Return ResourceManager.GetString("Alt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Analogies() As String
            Get
                Return ResourceManager.GetString("Analogies", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Analogy() As String
            Get
                Return ResourceManager.GetString("Analogy", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AnimatedCharts() As String
            Get
                Return ResourceManager.GetString("AnimatedCharts", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AnonymousPollingResetWarning() As String
            Get
                Return ResourceManager.GetString("AnonymousPollingResetWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AnswerFont() As String
            Get
                Return ResourceManager.GetString("AnswerFont", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AnswerKeys() As String
            Get
                Return ResourceManager.GetString("AnswerKeys", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Answers() As String
            Get
                Return ResourceManager.GetString("Answers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AnswerX() As String
            Get
                Return ResourceManager.GetString("AnswerX", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Application() As String
            Get
                Return ResourceManager.GetString("Application", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Arrow() As String
            Get
                Return ResourceManager.GetString("Arrow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AutoFixPrompt() As String
            Get
                Return ResourceManager.GetString("AutoFixPrompt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AutoUpdate() As String
            Get
                Return ResourceManager.GetString("AutoUpdate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Back() As String
            Get
                Return ResourceManager.GetString("Back", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property BackgroundColor() As String
            Get
                Return ResourceManager.GetString("BackgroundColor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Bevel() As String
            Get
                Return ResourceManager.GetString("Bevel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Blank() As String
            Get
                Return ResourceManager.GetString("Blank", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property BlinkingRectangle() As String
            Get
                Return ResourceManager.GetString("BlinkingRectangle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property BonjourName() As String
            Get
                Return ResourceManager.GetString("BonjourName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property btnBack() As String
            Get
                Return ResourceManager.GetString("btnBack", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property btnBrowse() As String
            Get
                Return ResourceManager.GetString("btnBrowse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property btnCancel() As String
            Get
                Return ResourceManager.GetString("btnCancel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property btnNext() As String
            Get
                Return ResourceManager.GetString("btnNext", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property BubbleSizeX() As String
            Get
                Return ResourceManager.GetString("BubbleSizeX", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property BuildingSlideXMsg() As String
            Get
                Return ResourceManager.GetString("BuildingSlideXMsg", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Cancel() As String
            Get
                Return ResourceManager.GetString("Cancel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CannotChangeSettingsDuringSlideShow() As String
            Get
                Return ResourceManager.GetString("CannotChangeSettingsDuringSlideShow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Change() As String
            Get
                Return ResourceManager.GetString("Change", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Channels() As String
            Get
                Return ResourceManager.GetString("Channels", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Chart2D() As String
            Get
                Return ResourceManager.GetString("Chart2D", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Chart3D() As String
            Get
                Return ResourceManager.GetString("Chart3D", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Charts() As String
            Get
                Return ResourceManager.GetString("Charts", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ChartsTip() As String
            Get
                Return ResourceManager.GetString("ChartsTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ChartType() As String
            Get
                Return ResourceManager.GetString("ChartType", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Checkmark() As String
            Get
                Return ResourceManager.GetString("Checkmark", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Clear() As String
            Get
                Return ResourceManager.GetString("Clear", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ClickToConnect() As String
            Get
                Return ResourceManager.GetString("ClickToConnect", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Clock() As String
            Get
                Return ResourceManager.GetString("Clock", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Close() As String
            Get
                Return ResourceManager.GetString("Close", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Closed() As String
            Get
                Return ResourceManager.GetString("Closed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ComparativeLinks() As String
            Get
                Return ResourceManager.GetString("ComparativeLinks", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Compete() As String
            Get
                Return ResourceManager.GetString("Compete", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConditionalBranching() As String
            Get
                Return ResourceManager.GetString("ConditionalBranching", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Connect() As String
            Get
                Return ResourceManager.GetString("Connect", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CONSONANTS() As String
            Get
                Return ResourceManager.GetString("CONSONANTS", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ContainsGraphChartConvertMessage() As String
            Get
                Return ResourceManager.GetString("ContainsGraphChartConvertMessage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ContainsGraphChartsWarning() As String
            Get
                Return ResourceManager.GetString("ContainsGraphChartsWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Content() As String
            Get
                Return ResourceManager.GetString("Content", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ContentTools() As String
            Get
                Return ResourceManager.GetString("ContentTools", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ContinueSession() As String
            Get
                Return ResourceManager.GetString("ContinueSession", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ContinueSessionDescription() As String
            Get
                Return ResourceManager.GetString("ContinueSessionDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ContinueText() As String
            Get
                Return ResourceManager.GetString("ContinueText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConvertingPresentation() As String
            Get
                Return ResourceManager.GetString("ConvertingPresentation", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConvertingSlideX() As String
            Get
                Return ResourceManager.GetString("ConvertingSlideX", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConvertText() As String
            Get
                Return ResourceManager.GetString("ConvertText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConvertToDemoWarning() As String
            Get
                Return ResourceManager.GetString("ConvertToDemoWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConvertToPicture() As String
            Get
                Return ResourceManager.GetString("ConvertToPicture", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Copy() As String
            Get
                Return ResourceManager.GetString("Copy", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Correct() As String
            Get
                Return ResourceManager.GetString("Correct", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CorrectAnswerIndicator() As String
            Get
                Return ResourceManager.GetString("CorrectAnswerIndicator", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CorrectAnswerIndicatorTip() As String
            Get
                Return ResourceManager.GetString("CorrectAnswerIndicatorTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CorrectIncorrect() As String
            Get
                Return ResourceManager.GetString("CorrectIncorrect", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CorrectPointValue() As String
            Get
                Return ResourceManager.GetString("CorrectPointValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CorrectValue() As String
            Get
                Return ResourceManager.GetString("CorrectValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Countdown() As String
            Get
                Return ResourceManager.GetString("Countdown", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CountdownTime() As String
            Get
                Return ResourceManager.GetString("CountdownTime", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CountdownTimer() As String
            Get
                Return ResourceManager.GetString("CountdownTimer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CountdownTip() As String
            Get
                Return ResourceManager.GetString("CountdownTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CreateNewList() As String
            Get
                Return ResourceManager.GetString("CreateNewList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CreatePList() As String
            Get
                Return ResourceManager.GetString("CreatePList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CreateText() As String
            Get
                Return ResourceManager.GetString("CreateText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CSVReps() As String
            Get
                Return ResourceManager.GetString("CSVReps", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CtlMod_2RcyclBin() As String
            Get
                Return ResourceManager.GetString("CtlMod_2RcyclBin", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CtlMod_CouldNotFind() As String
            Get
                Return ResourceManager.GetString("CtlMod_CouldNotFind", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CtlMod_VrfyPath() As String
            Get
                Return ResourceManager.GetString("CtlMod_VrfyPath", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Ctrl() As String
            Get
                Return ResourceManager.GetString("Ctrl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CurrentSession() As String
            Get
                Return ResourceManager.GetString("CurrentSession", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Custom() As String
            Get
                Return ResourceManager.GetString("Custom", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Cut() As String
            Get
                Return ResourceManager.GetString("Cut", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DefAnswerText() As String
            Get
                Return ResourceManager.GetString("DefAnswerText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DefaultM2MText() As String
            Get
                Return ResourceManager.GetString("DefaultM2MText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DefaultRankItem() As String
            Get
                Return ResourceManager.GetString("DefaultRankItem", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Defined() As String
            Get
                Return ResourceManager.GetString("Defined", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DefQuestText() As String
            Get
                Return ResourceManager.GetString("DefQuestText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Delete() As String
            Get
                Return ResourceManager.GetString("Delete", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Demographic() As String
            Get
                Return ResourceManager.GetString("Demographic", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DemographicAssignmentTip() As String
            Get
                Return ResourceManager.GetString("DemographicAssignmentTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DemographicComparison() As String
            Get
                Return ResourceManager.GetString("DemographicComparison", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DemographicWarning() As String
            Get
                Return ResourceManager.GetString("DemographicWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DemoteSlide() As String
            Get
                Return ResourceManager.GetString("DemoteSlide", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DemoteSlideDescription() As String
            Get
                Return ResourceManager.GetString("DemoteSlideDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DependentSlideWarningMessage() As String
            Get
                Return ResourceManager.GetString("DependentSlideWarningMessage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DependentSlideWarningMessage_Single() As String
            Get
                Return ResourceManager.GetString("DependentSlideWarningMessage_Single", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Devices() As String
            Get
                Return ResourceManager.GetString("Devices", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Disconnect() As String
            Get
                Return ResourceManager.GetString("Disconnect", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DisplayFont() As String
            Get
                Return ResourceManager.GetString("DisplayFont", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DistributedPie() As String
            Get
                Return ResourceManager.GetString("DistributedPie", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Done() As String
            Get
                Return ResourceManager.GetString("Done", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Doughnut() As String
            Get
                Return ResourceManager.GetString("Doughnut", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DurationColon() As String
            Get
                Return ResourceManager.GetString("DurationColon", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EditCurrentList() As String
            Get
                Return ResourceManager.GetString("EditCurrentList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EnableiPadPresenter() As String
            Get
                Return ResourceManager.GetString("EnableiPadPresenter", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EndTest() As String
            Get
                Return ResourceManager.GetString("EndTest", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EnterAnswerText() As String
            Get
                Return ResourceManager.GetString("EnterAnswerText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EnterQuestionText() As String
            Get
                Return ResourceManager.GetString("EnterQuestionText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Essay() As String
            Get
                Return ResourceManager.GetString("Essay", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Explosion() As String
            Get
                Return ResourceManager.GetString("Explosion", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExportSchemes() As String
            Get
                Return ResourceManager.GetString("ExportSchemes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Extract() As String
            Get
                Return ResourceManager.GetString("Extract", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FalseText() As String
            Get
                Return ResourceManager.GetString("FalseText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FastestResponder() As String
            Get
                Return ResourceManager.GetString("FastestResponder", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FastestResponders() As String
            Get
                Return ResourceManager.GetString("FastestResponders", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FastestRespondersTip() As String
            Get
                Return ResourceManager.GetString("FastestRespondersTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Feedback() As String
            Get
                Return ResourceManager.GetString("Feedback", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FeedbackColonParam() As String
            Get
                Return ResourceManager.GetString("FeedbackColonParam", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FIB() As String
            Get
                Return ResourceManager.GetString("FIB", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FieldColon() As String
            Get
                Return ResourceManager.GetString("FieldColon", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FieldDevID() As String
            Get
                Return ResourceManager.GetString("FieldDevID", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FieldFName() As String
            Get
                Return ResourceManager.GetString("FieldFName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FieldLName() As String
            Get
                Return ResourceManager.GetString("FieldLName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FieldName() As String
            Get
                Return ResourceManager.GetString("FieldName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FieldUserData() As String
            Get
                Return ResourceManager.GetString("FieldUserData", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property File() As String
            Get
                Return ResourceManager.GetString("File", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FileDNE() As String
            Get
                Return ResourceManager.GetString("FileDNE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FileDNETitle() As String
            Get
                Return ResourceManager.GetString("FileDNETitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FileNotFound() As String
            Get
                Return ResourceManager.GetString("FileNotFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FirstSlide() As String
            Get
                Return ResourceManager.GetString("FirstSlide", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Flexible() As String
            Get
                Return ResourceManager.GetString("Flexible", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ForceChannelChange() As String
            Get
                Return ResourceManager.GetString("ForceChannelChange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Gemstone() As String
            Get
                Return ResourceManager.GetString("Gemstone", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property General() As String
            Get
                Return ResourceManager.GetString("General", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GeneratingSlideX() As String
            Get
                Return ResourceManager.GetString("GeneratingSlideX", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Grade() As String
            Get
                Return ResourceManager.GetString("Grade", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GridFontSize() As String
            Get
                Return ResourceManager.GetString("GridFontSize", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GridRotate() As String
            Get
                Return ResourceManager.GetString("GridRotate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Grids() As String
            Get
                Return ResourceManager.GetString("Grids", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GridsTip() As String
            Get
                Return ResourceManager.GetString("GridsTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Headers() As String
            Get
                Return ResourceManager.GetString("Headers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Help() As String
            Get
                Return ResourceManager.GetString("Help", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property HighRankItem() As String
            Get
                Return ResourceManager.GetString("HighRankItem", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Horizontal() As String
            Get
                Return ResourceManager.GetString("Horizontal", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property HotSpot() As String
            Get
                Return ResourceManager.GetString("HotSpot", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property HotspotImageDemotion() As String
            Get
                Return ResourceManager.GetString("HotspotImageDemotion", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property HotSpotImageFailure_Size() As String
            Get
                Return ResourceManager.GetString("HotSpotImageFailure_Size", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property HotSpotImageFailure_Unknown() As String
            Get
                Return ResourceManager.GetString("HotSpotImageFailure_Unknown", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property HTMLReps() As String
            Get
                Return ResourceManager.GetString("HTMLReps", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IceBreaker() As String
            Get
                Return ResourceManager.GetString("IceBreaker", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IceBreakerTip() As String
            Get
                Return ResourceManager.GetString("IceBreakerTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Import() As String
            Get
                Return ResourceManager.GetString("Import", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImportingMatchingQuestionWarning() As String
            Get
                Return ResourceManager.GetString("ImportingMatchingQuestionWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImportingQuestionXMsg() As String
            Get
                Return ResourceManager.GetString("ImportingQuestionXMsg", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImportLimit200Items() As String
            Get
                Return ResourceManager.GetString("ImportLimit200Items", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImportQuestionList() As String
            Get
                Return ResourceManager.GetString("ImportQuestionList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ImportQuestionListDescription() As String
            Get
                Return ResourceManager.GetString("ImportQuestionListDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IncompatibleFile() As String
            Get
                Return ResourceManager.GetString("IncompatibleFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Incorrect() As String
            Get
                Return ResourceManager.GetString("Incorrect", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IncorrectPointValue() As String
            Get
                Return ResourceManager.GetString("IncorrectPointValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IncorrectValue() As String
            Get
                Return ResourceManager.GetString("IncorrectValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InsertCompetition() As String
            Get
                Return ResourceManager.GetString("InsertCompetition", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InsertCompetitionDescription() As String
            Get
                Return ResourceManager.GetString("InsertCompetitionDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InsertNewQuestion() As String
            Get
                Return ResourceManager.GetString("InsertNewQuestion", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InsertNewQuestionDescription() As String
            Get
                Return ResourceManager.GetString("InsertNewQuestionDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InsertObject() As String
            Get
                Return ResourceManager.GetString("InsertObject", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InsertObjectDescription() As String
            Get
                Return ResourceManager.GetString("InsertObjectDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InvalidResponseNotification() As String
            Get
                Return ResourceManager.GetString("InvalidResponseNotification", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IpadPresenterPort() As String
            Get
                Return ResourceManager.GetString("IpadPresenterPort", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IROnly() As String
            Get
                Return ResourceManager.GetString("IROnly", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Keywords() As String
            Get
                Return ResourceManager.GetString("Keywords", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property KeywordsColon() As String
            Get
                Return ResourceManager.GetString("KeywordsColon", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LabEnabled() As String
            Get
                Return ResourceManager.GetString("LabEnabled", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Landscape() As String
            Get
                Return ResourceManager.GetString("Landscape", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Letter() As String
            Get
                Return ResourceManager.GetString("Letter", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Likert() As String
            Get
                Return ResourceManager.GetString("Likert", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LikertAgree() As String
            Get
                Return ResourceManager.GetString("LikertAgree", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LikertDisagree() As String
            Get
                Return ResourceManager.GetString("LikertDisagree", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LikertNeutral() As String
            Get
                Return ResourceManager.GetString("LikertNeutral", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LikertQuestion() As String
            Get
                Return ResourceManager.GetString("LikertQuestion", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LikertSomewhatAgree() As String
            Get
                Return ResourceManager.GetString("LikertSomewhatAgree", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LikertSomewhatDisagree() As String
            Get
                Return ResourceManager.GetString("LikertSomewhatDisagree", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LikertStronglyAgree() As String
            Get
                Return ResourceManager.GetString("LikertStronglyAgree", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LikertStronglyDisagree() As String
            Get
                Return ResourceManager.GetString("LikertStronglyDisagree", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LikertTip() As String
            Get
                Return ResourceManager.GetString("LikertTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Limit200Items() As String
            Get
                Return ResourceManager.GetString("Limit200Items", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LivePolling() As String
            Get
                Return ResourceManager.GetString("LivePolling", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LivePollingResetWarning() As String
            Get
                Return ResourceManager.GetString("LivePollingResetWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LivePollingText() As String
            Get
                Return ResourceManager.GetString("LivePollingText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoadBeforeRegister() As String
            Get
                Return ResourceManager.GetString("LoadBeforeRegister", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoadList() As String
            Get
                Return ResourceManager.GetString("LoadList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoadParticipantList() As String
            Get
                Return ResourceManager.GetString("LoadParticipantList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoadParticipantListDescription() As String
            Get
                Return ResourceManager.GetString("LoadParticipantListDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoadQuestionListDNE() As String
            Get
                Return ResourceManager.GetString("LoadQuestionListDNE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoadQuestionListFailed() As String
            Get
                Return ResourceManager.GetString("LoadQuestionListFailed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Login() As String
            Get
                Return ResourceManager.GetString("Login", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoginInfo() As String
            Get
                Return ResourceManager.GetString("LoginInfo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoginInvalid() As String
            Get
                Return ResourceManager.GetString("LoginInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Logout() As String
            Get
                Return ResourceManager.GetString("Logout", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LowRankItem() As String
            Get
                Return ResourceManager.GetString("LowRankItem", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property M2M() As String
            Get
                Return ResourceManager.GetString("M2M", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Manage() As String
            Get
                Return ResourceManager.GetString("Manage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ManageParticipantLists() As String
            Get
                Return ResourceManager.GetString("ManageParticipantLists", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ManageParticipantListsDescription() As String
            Get
                Return ResourceManager.GetString("ManageParticipantListsDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MarkCorrect() As String
            Get
                Return ResourceManager.GetString("MarkCorrect", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MarkIncorrect() As String
            Get
                Return ResourceManager.GetString("MarkIncorrect", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Marquis() As String
            Get
                Return ResourceManager.GetString("Marquis", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Matching() As String
            Get
                Return ResourceManager.GetString("Matching", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Mean() As String
            Get
                Return ResourceManager.GetString("Mean", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeanX() As String
            Get
                Return ResourceManager.GetString("MeanX", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Median() As String
            Get
                Return ResourceManager.GetString("Median", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MedianX() As String
            Get
                Return ResourceManager.GetString("MedianX", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MessagingButton() As String
            Get
                Return ResourceManager.GetString("MessagingButton", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MessagingTip() As String
            Get
                Return ResourceManager.GetString("MessagingTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Milliseconds() As String
            Get
                Return ResourceManager.GetString("Milliseconds", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MinimumValue() As String
            Get
                Return ResourceManager.GetString("MinimumValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property mnuImport() As String
            Get
                Return ResourceManager.GetString("mnuImport", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property mnuRefresh() As String
            Get
                Return ResourceManager.GetString("mnuRefresh", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MultipleChoice() As String
            Get
                Return ResourceManager.GetString("MultipleChoice", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MultiResponse() As String
            Get
                Return ResourceManager.GetString("MultiResponse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MustContainAnswerText() As String
            Get
                Return ResourceManager.GetString("MustContainAnswerText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MustContainChart() As String
            Get
                Return ResourceManager.GetString("MustContainChart", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MustContainQuestionText() As String
            Get
                Return ResourceManager.GetString("MustContainQuestionText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MustContainTable() As String
            Get
                Return ResourceManager.GetString("MustContainTable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MustContainWordCloud() As String
            Get
                Return ResourceManager.GetString("MustContainWordCloud", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NA() As String
            Get
                Return ResourceManager.GetString("NA", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Need2Items1Criteria() As String
            Get
                Return ResourceManager.GetString("Need2Items1Criteria", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NewSession() As String
            Get
                Return ResourceManager.GetString("NewSession", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NewText() As String
            Get
                Return ResourceManager.GetString("NewText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NextText() As String
            Get
                Return ResourceManager.GetString("NextText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property No() As String
            Get
                Return ResourceManager.GetString("No", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NonAnonymousPollingResetWarning() As String
            Get
                Return ResourceManager.GetString("NonAnonymousPollingResetWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property None() As String
            Get
                Return ResourceManager.GetString("None", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoneParen() As String
            Get
                Return ResourceManager.GetString("NoneParen", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NonResponse() As String
            Get
                Return ResourceManager.GetString("NonResponse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NonresponseGrid() As String
            Get
                Return ResourceManager.GetString("NonresponseGrid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoPreference() As String
            Get
                Return ResourceManager.GetString("NoPreference", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoPrinters() As String
            Get
                Return ResourceManager.GetString("NoPrinters", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoResponseSource() As String
            Get
                Return ResourceManager.GetString("NoResponseSource", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoResponseSourceWarning() As String
            Get
                Return ResourceManager.GetString("NoResponseSourceWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoSessionData() As String
            Get
                Return ResourceManager.GetString("NoSessionData", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoValue() As String
            Get
                Return ResourceManager.GetString("NoValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Number_Percent() As String
            Get
                Return ResourceManager.GetString("Number_Percent", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NumberAnswer() As String
            Get
                Return ResourceManager.GetString("NumberAnswer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NumberAnswers() As String
            Get
                Return ResourceManager.GetString("NumberAnswers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NumericResponse() As String
            Get
                Return ResourceManager.GetString("NumericResponse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Objects() As String
            Get
                Return ResourceManager.GetString("Objects", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Offset() As String
            Get
                Return ResourceManager.GetString("Offset", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OK() As String
            Get
                Return ResourceManager.GetString("OK", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OnlineTutorials() As String
            Get
                Return ResourceManager.GetString("OnlineTutorials", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OnlySupport10AnswersWarning() As String
            Get
                Return ResourceManager.GetString("OnlySupport10AnswersWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Open() As String
            Get
                Return ResourceManager.GetString("Open", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Other() As String
            Get
                Return ResourceManager.GetString("Other", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Overall() As String
            Get
                Return ResourceManager.GetString("Overall", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Participant() As String
            Get
                Return ResourceManager.GetString("Participant", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ParticipantLeaderboard() As String
            Get
                Return ResourceManager.GetString("ParticipantLeaderboard", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ParticipantLeaderboardTip() As String
            Get
                Return ResourceManager.GetString("ParticipantLeaderboardTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ParticipantLeaders() As String
            Get
                Return ResourceManager.GetString("ParticipantLeaders", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ParticipantList() As String
            Get
                Return ResourceManager.GetString("ParticipantList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ParticipantListColon() As String
            Get
                Return ResourceManager.GetString("ParticipantListColon", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ParticipantListColonParam() As String
            Get
                Return ResourceManager.GetString("ParticipantListColonParam", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ParticipantLists() As String
            Get
                Return ResourceManager.GetString("ParticipantLists", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ParticipantMonitor() As String
            Get
                Return ResourceManager.GetString("ParticipantMonitor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ParticipantMonitorDescription() As String
            Get
                Return ResourceManager.GetString("ParticipantMonitorDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ParticipantParam() As String
            Get
                Return ResourceManager.GetString("ParticipantParam", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Participants() As String
            Get
                Return ResourceManager.GetString("Participants", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PartListTemplates() As String
            Get
                Return ResourceManager.GetString("PartListTemplates", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Password() As String
            Get
                Return ResourceManager.GetString("Password", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Paste() As String
            Get
                Return ResourceManager.GetString("Paste", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Picture() As String
            Get
                Return ResourceManager.GetString("Picture", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PleaseEnterYourResponse() As String
            Get
                Return ResourceManager.GetString("PleaseEnterYourResponse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PleaseMakeYourSelection() As String
            Get
                Return ResourceManager.GetString("PleaseMakeYourSelection", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PleaseSelectTeam() As String
            Get
                Return ResourceManager.GetString("PleaseSelectTeam", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Points() As String
            Get
                Return ResourceManager.GetString("Points", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Poll() As String
            Get
                Return ResourceManager.GetString("Poll", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Polling() As String
            Get
                Return ResourceManager.GetString("Polling", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PollingClosed() As String
            Get
                Return ResourceManager.GetString("PollingClosed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PollingClosed_ShowbarCollapsed() As String
            Get
                Return ResourceManager.GetString("PollingClosed_ShowbarCollapsed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PollingOpen() As String
            Get
                Return ResourceManager.GetString("PollingOpen", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PollingOpen_ShowbarCollapsed() As String
            Get
                Return ResourceManager.GetString("PollingOpen_ShowbarCollapsed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PollingSource() As String
            Get
                Return ResourceManager.GetString("PollingSource", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PollingSourceDescription() As String
            Get
                Return ResourceManager.GetString("PollingSourceDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PollStatusColonParam() As String
            Get
                Return ResourceManager.GetString("PollStatusColonParam", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PowerPointPolling() As String
            Get
                Return ResourceManager.GetString("PowerPointPolling", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PowerPointScheme() As String
            Get
                Return ResourceManager.GetString("PowerPointScheme", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Preferences() As String
            Get
                Return ResourceManager.GetString("Preferences", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PreloadSlideX() As String
            Get
                Return ResourceManager.GetString("PreloadSlideX", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Presentation() As String
            Get
                Return ResourceManager.GetString("Presentation", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Preview() As String
            Get
                Return ResourceManager.GetString("Preview", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Print() As String
            Get
                Return ResourceManager.GetString("Print", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PriorityRanking() As String
            Get
                Return ResourceManager.GetString("PriorityRanking", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PriorityRankingTip() As String
            Get
                Return ResourceManager.GetString("PriorityRankingTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Prompt() As String
            Get
                Return ResourceManager.GetString("Prompt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Proxy_MsgTestFailed() As String
            Get
                Return ResourceManager.GetString("Proxy_MsgTestFailed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Proxy_MsgTestSuccess() As String
            Get
                Return ResourceManager.GetString("Proxy_MsgTestSuccess", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property QTIDocument() As String
            Get
                Return ResourceManager.GetString("QTIDocument", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Question() As String
            Get
                Return ResourceManager.GetString("Question", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property QuestionFont() As String
            Get
                Return ResourceManager.GetString("QuestionFont", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property QuestionList() As String
            Get
                Return ResourceManager.GetString("QuestionList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property QuestionListFilter() As String
            Get
                Return ResourceManager.GetString("QuestionListFilter", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Questions() As String
            Get
                Return ResourceManager.GetString("Questions", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property QuesTypeColonParam() As String
            Get
                Return ResourceManager.GetString("QuesTypeColonParam", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RacingLeaderBoard() As String
            Get
                Return ResourceManager.GetString("RacingLeaderBoard", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Rank() As String
            Get
                Return ResourceManager.GetString("Rank", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RankingWizard() As String
            Get
                Return ResourceManager.GetString("RankingWizard", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RealTimeRegistration() As String
            Get
                Return ResourceManager.GetString("RealTimeRegistration", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RealTimeRegistrationDescription() As String
            Get
                Return ResourceManager.GetString("RealTimeRegistrationDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RealTimeRegistrationTool() As String
            Get
                Return ResourceManager.GetString("RealTimeRegistrationTool", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Receiver() As String
            Get
                Return ResourceManager.GetString("Receiver", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceiverConnection() As String
            Get
                Return ResourceManager.GetString("ReceiverConnection", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReceiverDescription() As String
            Get
                Return ResourceManager.GetString("ReceiverDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Rectangle() As String
            Get
                Return ResourceManager.GetString("Rectangle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RegistrationClosed() As String
            Get
                Return ResourceManager.GetString("RegistrationClosed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RegistrationOpen() As String
            Get
                Return ResourceManager.GetString("RegistrationOpen", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RegToolHeader() As String
            Get
                Return ResourceManager.GetString("RegToolHeader", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Release() As String
            Get
                Return ResourceManager.GetString("Release", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RememberMe() As String
            Get
                Return ResourceManager.GetString("RememberMe", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RemoveParticipant() As String
            Get
                Return ResourceManager.GetString("RemoveParticipant", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Repoll() As String
            Get
                Return ResourceManager.GetString("Repoll", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Reports() As String
            Get
                Return ResourceManager.GetString("Reports", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ReportsDescription() As String
            Get
                Return ResourceManager.GetString("ReportsDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResetCanceledTitle() As String
            Get
                Return ResourceManager.GetString("ResetCanceledTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResetCanceledWarning() As String
            Get
                Return ResourceManager.GetString("ResetCanceledWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResetSelectSlidesDescription() As String
            Get
                Return ResourceManager.GetString("ResetSelectSlidesDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResetSession() As String
            Get
                Return ResourceManager.GetString("ResetSession", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResetSessionDescription() As String
            Get
                Return ResourceManager.GetString("ResetSessionDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResetText() As String
            Get
                Return ResourceManager.GetString("ResetText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResettingSlideX() As String
            Get
                Return ResourceManager.GetString("ResettingSlideX", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Response1() As String
            Get
                Return ResourceManager.GetString("Response1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResponseCounter() As String
            Get
                Return ResourceManager.GetString("ResponseCounter", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResponseDevices() As String
            Get
                Return ResourceManager.GetString("ResponseDevices", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResponseGrid() As String
            Get
                Return ResourceManager.GetString("ResponseGrid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Responses() As String
            Get
                Return ResourceManager.GetString("Responses", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResponsesColonParam() As String
            Get
                Return ResourceManager.GetString("ResponsesColonParam", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResponsesOnly() As String
            Get
                Return ResourceManager.GetString("ResponsesOnly", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResponseTable() As String
            Get
                Return ResourceManager.GetString("ResponseTable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResponseWare() As String
            Get
                Return ResourceManager.GetString("ResponseWare", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResponseWareToolTip() As String
            Get
                Return ResourceManager.GetString("ResponseWareToolTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RestoreDefaults() As String
            Get
                Return ResourceManager.GetString("RestoreDefaults", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Results() As String
            Get
                Return ResourceManager.GetString("Results", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResultsFor() As String
            Get
                Return ResourceManager.GetString("ResultsFor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ResultSlide() As String
            Get
                Return ResourceManager.GetString("ResultSlide", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RWWDisconnectMsg() As String
            Get
                Return ResourceManager.GetString("RWWDisconnectMsg", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Save() As String
            Get
                Return ResourceManager.GetString("Save", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SaveAndUploadDisabledText() As String
            Get
                Return ResourceManager.GetString("SaveAndUploadDisabledText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SaveAndUploadEnabledText() As String
            Get
                Return ResourceManager.GetString("SaveAndUploadEnabledText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SaveAndUploadSession() As String
            Get
                Return ResourceManager.GetString("SaveAndUploadSession", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SaveAs() As String
            Get
                Return ResourceManager.GetString("SaveAs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SaveAsNewSession() As String
            Get
                Return ResourceManager.GetString("SaveAsNewSession", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Saved() As String
            Get
                Return ResourceManager.GetString("Saved", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SaveDescription() As String
            Get
                Return ResourceManager.GetString("SaveDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SaveLoad() As String
            Get
                Return ResourceManager.GetString("SaveLoad", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SaveSession() As String
            Get
                Return ResourceManager.GetString("SaveSession", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Score() As String
            Get
                Return ResourceManager.GetString("Score", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Screenshots() As String
            Get
                Return ResourceManager.GetString("Screenshots", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Seconds() As String
            Get
                Return ResourceManager.GetString("Seconds", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SecondSlide() As String
            Get
                Return ResourceManager.GetString("SecondSlide", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SelectParticipantList() As String
            Get
                Return ResourceManager.GetString("SelectParticipantList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SelectParticipantListDescription() As String
            Get
                Return ResourceManager.GetString("SelectParticipantListDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SelectPollingType() As String
            Get
                Return ResourceManager.GetString("SelectPollingType", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SelectSession() As String
            Get
                Return ResourceManager.GetString("SelectSession", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SelectSlides() As String
            Get
                Return ResourceManager.GetString("SelectSlides", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Session() As String
            Get
                Return ResourceManager.GetString("Session", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SessionFilter() As String
            Get
                Return ResourceManager.GetString("SessionFilter", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SessionID() As String
            Get
                Return ResourceManager.GetString("SessionID", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SessionName() As String
            Get
                Return ResourceManager.GetString("SessionName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SessionReports() As String
            Get
                Return ResourceManager.GetString("SessionReports", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Sessions() As String
            Get
                Return ResourceManager.GetString("Sessions", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Setting() As String
            Get
                Return ResourceManager.GetString("Setting", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Settings() As String
            Get
                Return ResourceManager.GetString("Settings", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Shift() As String
            Get
                Return ResourceManager.GetString("Shift", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ShortAnswer() As String
            Get
                Return ResourceManager.GetString("ShortAnswer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Shortcut() As String
            Get
                Return ResourceManager.GetString("Shortcut", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ShortcutInUse() As String
            Get
                Return ResourceManager.GetString("ShortcutInUse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Showbar() As String
            Get
                Return ResourceManager.GetString("Showbar", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ShowResults() As String
            Get
                Return ResourceManager.GetString("ShowResults", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ShowStatusItem() As String
            Get
                Return ResourceManager.GetString("ShowStatusItem", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Simulated() As String
            Get
                Return ResourceManager.GetString("Simulated", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SimulatedPollingResetWarning() As String
            Get
                Return ResourceManager.GetString("SimulatedPollingResetWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SimulatedPollingText() As String
            Get
                Return ResourceManager.GetString("SimulatedPollingText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SimulatedWarning() As String
            Get
                Return ResourceManager.GetString("SimulatedWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Smiley() As String
            Get
                Return ResourceManager.GetString("Smiley", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Software() As String
            Get
                Return ResourceManager.GetString("Software", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SoundFile() As String
            Get
                Return ResourceManager.GetString("SoundFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Space() As String
            Get
                Return ResourceManager.GetString("Space", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Speech() As String
            Get
                Return ResourceManager.GetString("Speech", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SpeedScoring() As String
            Get
                Return ResourceManager.GetString("SpeedScoring", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Square() As String
            Get
                Return ResourceManager.GetString("Square", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StandardDeviation() As String
            Get
                Return ResourceManager.GetString("StandardDeviation", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StandardDeviationX() As String
            Get
                Return ResourceManager.GetString("StandardDeviationX", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Standards_Standards() As String
            Get
                Return ResourceManager.GetString("Standards_Standards", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Star() As String
            Get
                Return ResourceManager.GetString("Star", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StartPolling() As String
            Get
                Return ResourceManager.GetString("StartPolling", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StartTest() As String
            Get
                Return ResourceManager.GetString("StartTest", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Stats() As String
            Get
                Return ResourceManager.GetString("Stats", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StatsTip() As String
            Get
                Return ResourceManager.GetString("StatsTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StopPolling() As String
            Get
                Return ResourceManager.GetString("StopPolling", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Tab() As String
            Get
                Return ResourceManager.GetString("Tab", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Table() As String
            Get
                Return ResourceManager.GetString("Table", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TableFont() As String
            Get
                Return ResourceManager.GetString("TableFont", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Team() As String
            Get
                Return ResourceManager.GetString("Team", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TeamAssignment() As String
            Get
                Return ResourceManager.GetString("TeamAssignment", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TeamAssignmentTip() As String
            Get
                Return ResourceManager.GetString("TeamAssignmentTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TeamLeaderboard() As String
            Get
                Return ResourceManager.GetString("TeamLeaderboard", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TeamLeaderboardTip() As String
            Get
                Return ResourceManager.GetString("TeamLeaderboardTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TeamMVP() As String
            Get
                Return ResourceManager.GetString("TeamMVP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TeamMVPBoard() As String
            Get
                Return ResourceManager.GetString("TeamMVPBoard", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TeamMVPBoardTip() As String
            Get
                Return ResourceManager.GetString("TeamMVPBoardTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TeamRacingScores() As String
            Get
                Return ResourceManager.GetString("TeamRacingScores", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TeamScore() As String
            Get
                Return ResourceManager.GetString("TeamScore", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TeamScores() As String
            Get
                Return ResourceManager.GetString("TeamScores", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Tests() As String
            Get
                Return ResourceManager.GetString("Tests", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TextFile() As String
            Get
                Return ResourceManager.GetString("TextFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TextFiles() As String
            Get
                Return ResourceManager.GetString("TextFiles", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ThreeDColumn() As String
            Get
                Return ResourceManager.GetString("ThreeDColumn", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ThreeDDoughnut() As String
            Get
                Return ResourceManager.GetString("ThreeDDoughnut", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ThreeDPie() As String
            Get
                Return ResourceManager.GetString("ThreeDPie", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ToggleNonResponseGrid() As String
            Get
                Return ResourceManager.GetString("ToggleNonResponseGrid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ToggleResponseGrid() As String
            Get
                Return ResourceManager.GetString("ToggleResponseGrid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Tools() As String
            Get
                Return ResourceManager.GetString("Tools", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ToolsDescription() As String
            Get
                Return ResourceManager.GetString("ToolsDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Total() As String
            Get
                Return ResourceManager.GetString("Total", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TPAnd() As String
            Get
                Return ResourceManager.GetString("TPAnd", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TPOr() As String
            Get
                Return ResourceManager.GetString("TPOr", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TPQuestionFiles() As String
            Get
                Return ResourceManager.GetString("TPQuestionFiles", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TrueFalse() As String
            Get
                Return ResourceManager.GetString("TrueFalse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TrueText() As String
            Get
                Return ResourceManager.GetString("TrueText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TT_RegBack() As String
            Get
                Return ResourceManager.GetString("TT_RegBack", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TT_RegForward() As String
            Get
                Return ResourceManager.GetString("TT_RegForward", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraleZa2008ConversionWarning() As String
            Get
                Return ResourceManager.GetString("DraleZa2008ConversionWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraleZaCorrections() As String
            Get
                Return ResourceManager.GetString("DraleZaCorrections", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraleZaExeNotFoundWarning() As String
            Get
                Return ResourceManager.GetString("DraleZaExeNotFoundWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraleZaHelp() As String
            Get
                Return ResourceManager.GetString("DraleZaHelp", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraleZaHelpDescription() As String
            Get
                Return ResourceManager.GetString("DraleZaHelpDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraleZaPane() As String
            Get
                Return ResourceManager.GetString("DraleZaPane", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraleZaPaneDescription() As String
            Get
                Return ResourceManager.GetString("DraleZaPaneDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraleZaPaneTip() As String
            Get
                Return ResourceManager.GetString("DraleZaPaneTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraleZaPreferences() As String
            Get
                Return ResourceManager.GetString("DraleZaPreferences", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraleZaPreferencesDescription() As String
            Get
                Return ResourceManager.GetString("DraleZaPreferencesDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DraleZaSlidePane() As String
            Get
                Return ResourceManager.GetString("DraleZaSlidePane", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TwoDBar() As String
            Get
                Return ResourceManager.GetString("TwoDBar", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TwoDColumn() As String
            Get
                Return ResourceManager.GetString("TwoDColumn", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TwoDDoughnut() As String
            Get
                Return ResourceManager.GetString("TwoDDoughnut", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TwoDPie() As String
            Get
                Return ResourceManager.GetString("TwoDPie", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UnableToRepair() As String
            Get
                Return ResourceManager.GetString("UnableToRepair", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Unknown() As String
            Get
                Return ResourceManager.GetString("Unknown", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UnknownError() As String
            Get
                Return ResourceManager.GetString("UnknownError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Unlimited() As String
            Get
                Return ResourceManager.GetString("Unlimited", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Update() As String
            Get
                Return ResourceManager.GetString("Update", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UpdatingSlide() As String
            Get
                Return ResourceManager.GetString("UpdatingSlide", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UpdatingStandards() As String
            Get
                Return ResourceManager.GetString("UpdatingStandards", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property URL() As String
            Get
                Return ResourceManager.GetString("URL", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UseExcel() As String
            Get
                Return ResourceManager.GetString("UseExcel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UserGuide() As String
            Get
                Return ResourceManager.GetString("UserGuide", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Username() As String
            Get
                Return ResourceManager.GetString("Username", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ValueMatchesColon() As String
            Get
                Return ResourceManager.GetString("ValueMatchesColon", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ValuesColon() As String
            Get
                Return ResourceManager.GetString("ValuesColon", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Variance() As String
            Get
                Return ResourceManager.GetString("Variance", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property VarianceX() As String
            Get
                Return ResourceManager.GetString("VarianceX", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Vertical() As String
            Get
                Return ResourceManager.GetString("Vertical", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property View() As String
            Get
                Return ResourceManager.GetString("View", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property VOWELS() As String
            Get
                Return ResourceManager.GetString("VOWELS", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Wager() As String
            Get
                Return ResourceManager.GetString("Wager", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WagerDefaultText() As String
            Get
                Return ResourceManager.GetString("WagerDefaultText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WagerTip() As String
            Get
                Return ResourceManager.GetString("WagerTip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Winner_() As String
            Get
                Return ResourceManager.GetString("Winner_", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WordCloud() As String
            Get
                Return ResourceManager.GetString("WordCloud", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WordCloudDefault1() As String
            Get
                Return ResourceManager.GetString("WordCloudDefault1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WordCloudDefault10() As String
            Get
                Return ResourceManager.GetString("WordCloudDefault10", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WordCloudDefault2() As String
            Get
                Return ResourceManager.GetString("WordCloudDefault2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WordCloudDefault3() As String
            Get
                Return ResourceManager.GetString("WordCloudDefault3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WordCloudDefault4() As String
            Get
                Return ResourceManager.GetString("WordCloudDefault4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WordCloudDefault5() As String
            Get
                Return ResourceManager.GetString("WordCloudDefault5", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WordCloudDefault6() As String
            Get
                Return ResourceManager.GetString("WordCloudDefault6", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WordCloudDefault7() As String
            Get
                Return ResourceManager.GetString("WordCloudDefault7", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WordCloudDefault8() As String
            Get
                Return ResourceManager.GetString("WordCloudDefault8", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WordCloudDefault9() As String
            Get
                Return ResourceManager.GetString("WordCloudDefault9", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WordScramble() As String
            Get
                Return ResourceManager.GetString("WordScramble", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WordScrambleInputMessage() As String
            Get
                Return ResourceManager.GetString("WordScrambleInputMessage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property XMLDocument() As String
            Get
                Return ResourceManager.GetString("XMLDocument", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property XMLFile() As String
            Get
                Return ResourceManager.GetString("XMLFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property XofY() As String
            Get
                Return ResourceManager.GetString("XofY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property XPercent() As String
            Get
                Return ResourceManager.GetString("XPercent", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Yes() As String
            Get
                Return ResourceManager.GetString("Yes", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
