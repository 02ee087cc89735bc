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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SyraTix.Localization", GetType(Localization).Assembly)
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

        Friend Shared ReadOnly Property About() As String
            Get
                Return ResourceManager.GetString("About", resourceCulture)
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

        Friend Shared ReadOnly Property Alt() As String
            Get
                Return ResourceManager.GetString("Alt", resourceCulture)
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

        Friend Shared ReadOnly Property Application() As String
            Get
                Return ResourceManager.GetString("Application", resourceCulture)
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

        Friend Shared ReadOnly Property Blank() As String
            Get
                Return ResourceManager.GetString("Blank", resourceCulture)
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

        Friend Shared ReadOnly Property Cancel() As String
            Get
                Return ResourceManager.GetString("Cancel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Change() As String
            Get
                Return ResourceManager.GetString("Change", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangeQuestionList() As String
            Get
                Return ResourceManager.GetString("ChangeQuestionList", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Channel() As String
            Get
                Return ResourceManager.GetString("Channel", resourceCulture)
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

        Friend Shared ReadOnly Property ChartType() As String
            Get
                Return ResourceManager.GetString("ChartType", resourceCulture)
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

        Friend Shared ReadOnly Property ClosePollingMsg() As String
            Get
                Return ResourceManager.GetString("ClosePollingMsg", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Connect() As String
            Get
                Return ResourceManager.GetString("Connect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ContinueSession() As String
            Get
                Return ResourceManager.GetString("ContinueSession", resourceCulture)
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

        Friend Shared ReadOnly Property CreatePList() As String
            Get
                Return ResourceManager.GetString("CreatePList", resourceCulture)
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

        Friend Shared ReadOnly Property DeleteQuestionTitle() As String
            Get
                Return ResourceManager.GetString("DeleteQuestionTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeleteQuestionWarning() As String
            Get
                Return ResourceManager.GetString("DeleteQuestionWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Demographic() As String
            Get
                Return ResourceManager.GetString("Demographic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DemographicComparison() As String
            Get
                Return ResourceManager.GetString("DemographicComparison", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceAssignmentComplete() As String
            Get
                Return ResourceManager.GetString("DeviceAssignmentComplete", resourceCulture)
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

        Friend Shared ReadOnly Property Done() As String
            Get
                Return ResourceManager.GetString("Done", resourceCulture)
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

        Friend Shared ReadOnly Property Essay() As String
            Get
                Return ResourceManager.GetString("Essay", resourceCulture)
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

        Friend Shared ReadOnly Property FailedToSaveSessionFileDoTo() As String
            Get
                Return ResourceManager.GetString("FailedToSaveSessionFileDoTo", resourceCulture)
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

        Friend Shared ReadOnly Property File() As String
            Get
                Return ResourceManager.GetString("File", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileNotFound() As String
            Get
                Return ResourceManager.GetString("FileNotFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ForceChannelChange() As String
            Get
                Return ResourceManager.GetString("ForceChannelChange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property General() As String
            Get
                Return ResourceManager.GetString("General", resourceCulture)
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

        Friend Shared ReadOnly Property Group() As String
            Get
                Return ResourceManager.GetString("Group", resourceCulture)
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

        Friend Shared ReadOnly Property HTMLReps() As String
            Get
                Return ResourceManager.GetString("HTMLReps", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Import() As String
            Get
                Return ResourceManager.GetString("Import", resourceCulture)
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

        Friend Shared ReadOnly Property Join() As String
            Get
                Return ResourceManager.GetString("Join", resourceCulture)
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

        Friend Shared ReadOnly Property ListColon() As String
            Get
                Return ResourceManager.GetString("ListColon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadBeforeRegister() As String
            Get
                Return ResourceManager.GetString("LoadBeforeRegister", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadQuestionList() As String
            Get
                Return ResourceManager.GetString("LoadQuestionList", resourceCulture)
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

        Friend Shared ReadOnly Property M2M() As String
            Get
                Return ResourceManager.GetString("M2M", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MarkCorrect() As String
            Get
                Return ResourceManager.GetString("MarkCorrect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MarkCorrectAnswer() As String
            Get
                Return ResourceManager.GetString("MarkCorrectAnswer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MarkIncorrect() As String
            Get
                Return ResourceManager.GetString("MarkIncorrect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MatchedColon() As String
            Get
                Return ResourceManager.GetString("MatchedColon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Matching() As String
            Get
                Return ResourceManager.GetString("Matching", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MaximizeShowbar() As String
            Get
                Return ResourceManager.GetString("MaximizeShowbar", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Messaging() As String
            Get
                Return ResourceManager.GetString("Messaging", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Milliseconds() As String
            Get
                Return ResourceManager.GetString("Milliseconds", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MinimizeShowbarTip() As String
            Get
                Return ResourceManager.GetString("MinimizeShowbarTip", resourceCulture)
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

        Friend Shared ReadOnly Property NA() As String
            Get
                Return ResourceManager.GetString("NA", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NewSession() As String
            Get
                Return ResourceManager.GetString("NewSession", resourceCulture)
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

        Friend Shared ReadOnly Property NoneSquareBrackets() As String
            Get
                Return ResourceManager.GetString("NoneSquareBrackets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NonresponseGrid() As String
            Get
                Return ResourceManager.GetString("NonresponseGrid", resourceCulture)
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

        Friend Shared ReadOnly Property OK() As String
            Get
                Return ResourceManager.GetString("OK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Open() As String
            Get
                Return ResourceManager.GetString("Open", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenPollingMsg() As String
            Get
                Return ResourceManager.GetString("OpenPollingMsg", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Other() As String
            Get
                Return ResourceManager.GetString("Other", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantLeaderboard() As String
            Get
                Return ResourceManager.GetString("ParticipantLeaderboard", resourceCulture)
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

        Friend Shared ReadOnly Property PleaseSelectGroup() As String
            Get
                Return ResourceManager.GetString("PleaseSelectGroup", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PleaseSelectTeam() As String
            Get
                Return ResourceManager.GetString("PleaseSelectTeam", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property plwiz_Anon() As String
            Get
                Return ResourceManager.GetString("plwiz_Anon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property plwiz_Auto() As String
            Get
                Return ResourceManager.GetString("plwiz_Auto", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Poll() As String
            Get
                Return ResourceManager.GetString("Poll", resourceCulture)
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

        Friend Shared ReadOnly Property PollStatusColonParam() As String
            Get
                Return ResourceManager.GetString("PollStatusColonParam", resourceCulture)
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

        Friend Shared ReadOnly Property QuestionPollingClosedEvent() As String
            Get
                Return ResourceManager.GetString("QuestionPollingClosedEvent", resourceCulture)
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

        Friend Shared ReadOnly Property RegistrationClosed() As String
            Get
                Return ResourceManager.GetString("RegistrationClosed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RegistrationMakePermanent() As String
            Get
                Return ResourceManager.GetString("RegistrationMakePermanent", resourceCulture)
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

        Friend Shared ReadOnly Property ResetSession() As String
            Get
                Return ResourceManager.GetString("ResetSession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Response() As String
            Get
                Return ResourceManager.GetString("Response", resourceCulture)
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

        Friend Shared ReadOnly Property SaveAs() As String
            Get
                Return ResourceManager.GetString("SaveAs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Saved() As String
            Get
                Return ResourceManager.GetString("Saved", resourceCulture)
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

        Friend Shared ReadOnly Property SelectSession() As String
            Get
                Return ResourceManager.GetString("SelectSession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelfPacedSessionError() As String
            Get
                Return ResourceManager.GetString("SelfPacedSessionError", resourceCulture)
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

        Friend Shared ReadOnly Property Sessions() As String
            Get
                Return ResourceManager.GetString("Sessions", resourceCulture)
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

        Friend Shared ReadOnly Property SimulatedWarning() As String
            Get
                Return ResourceManager.GetString("SimulatedWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Space() As String
            Get
                Return ResourceManager.GetString("Space", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SpeedScoring() As String
            Get
                Return ResourceManager.GetString("SpeedScoring", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Standards() As String
            Get
                Return ResourceManager.GetString("Standards", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Standards_Standards() As String
            Get
                Return ResourceManager.GetString("Standards_Standards", resourceCulture)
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

        Friend Shared ReadOnly Property TeamLeaderboard() As String
            Get
                Return ResourceManager.GetString("TeamLeaderboard", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TeamScore() As String
            Get
                Return ResourceManager.GetString("TeamScore", resourceCulture)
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

        Friend Shared ReadOnly Property Total() As String
            Get
                Return ResourceManager.GetString("Total", resourceCulture)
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

        Friend Shared ReadOnly Property UploadDisabledTooltip() As String
            Get
                Return ResourceManager.GetString("UploadDisabledTooltip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadEnabledTooltip() As String
            Get
                Return ResourceManager.GetString("UploadEnabledTooltip", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property URL() As String
            Get
                Return ResourceManager.GetString("URL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Username() As String
            Get
                Return ResourceManager.GetString("Username", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ValueColon() As String
            Get
                Return ResourceManager.GetString("ValueColon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property View() As String
            Get
                Return ResourceManager.GetString("View", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Wager() As String
            Get
                Return ResourceManager.GetString("Wager", resourceCulture)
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

        Friend Shared ReadOnly Property Yes() As String
            Get
                Return ResourceManager.GetString("Yes", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
