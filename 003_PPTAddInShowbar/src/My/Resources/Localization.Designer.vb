Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("PPTAddInShowbar.Localization", GetType(Localization).Assembly)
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
        
        Friend Shared ReadOnly Property _Auto() As String
            Get
                Return ResourceManager.GetString("Auto", resourceCulture)
            End Get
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
        
        Friend Shared ReadOnly Property Anonymous() As String
            Get
                Return ResourceManager.GetString("Anonymous", resourceCulture)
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
        
        Friend Shared ReadOnly Property CanNotShowRealTimeWarning() As String
            Get
                Return ResourceManager.GetString("CanNotShowRealTimeWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Change() As String
            Get
                Return ResourceManager.GetString("Change", resourceCulture)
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
        
        Friend Shared ReadOnly Property ClosingPolling() As String
            Get
                Return ResourceManager.GetString("ClosingPolling", resourceCulture)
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
        
        Friend Shared ReadOnly Property CorruptPlistMessage() As String
            Get
                Return ResourceManager.GetString("CorruptPlistMessage", resourceCulture)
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
        
        Friend Shared ReadOnly Property DeleteConfirmTitle() As String
            Get
                Return ResourceManager.GetString("DeleteConfirmTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeleteConfirmWarning() As String
            Get
                Return ResourceManager.GetString("DeleteConfirmWarning", resourceCulture)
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
        
        Friend Shared ReadOnly Property ErrorTitle() As String
            Get
                Return ResourceManager.GetString("ErrorTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Essay() As String
            Get
                Return ResourceManager.GetString("Essay", resourceCulture)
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
        
        Friend Shared ReadOnly Property GroupNameWithBullet() As String
            Get
                Return ResourceManager.GetString("GroupNameWithBullet", resourceCulture)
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
        
        Friend Shared ReadOnly Property Insert() As String
            Get
                Return ResourceManager.GetString("Insert", resourceCulture)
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
        
        Friend Shared ReadOnly Property LMSServices_BBLoaderConstraints() As String
            Get
                Return ResourceManager.GetString("LMSServices_BBLoaderConstraints", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMSServices_BBPropertiesNotSet() As String
            Get
                Return ResourceManager.GetString("LMSServices_BBPropertiesNotSet", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMSServices_UnableConnect() As String
            Get
                Return ResourceManager.GetString("LMSServices_UnableConnect", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMSServices_UnableGetCourses() As String
            Get
                Return ResourceManager.GetString("LMSServices_UnableGetCourses", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoadFileFailed() As String
            Get
                Return ResourceManager.GetString("LoadFileFailed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoadingStandards() As String
            Get
                Return ResourceManager.GetString("LoadingStandards", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoadPListFailed() As String
            Get
                Return ResourceManager.GetString("LoadPListFailed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Login() As String
            Get
                Return ResourceManager.GetString("Login", resourceCulture)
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
        
        Friend Shared ReadOnly Property MinimizeShowbar() As String
            Get
                Return ResourceManager.GetString("MinimizeShowbar", resourceCulture)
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
        
        Friend Shared ReadOnly Property MoveShowbar() As String
            Get
                Return ResourceManager.GetString("MoveShowbar", resourceCulture)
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
        
        Friend Shared ReadOnly Property OriginalWager() As String
            Get
                Return ResourceManager.GetString("OriginalWager", resourceCulture)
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
        
        Friend Shared ReadOnly Property ParticipantListColonParam() As String
            Get
                Return ResourceManager.GetString("ParticipantListColonParam", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ParticipantListCountNotBeUpdated() As String
            Get
                Return ResourceManager.GetString("ParticipantListCountNotBeUpdated", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ParticipantLists() As String
            Get
                Return ResourceManager.GetString("ParticipantLists", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ParticipantListUpdateFailed() As String
            Get
                Return ResourceManager.GetString("ParticipantListUpdateFailed", resourceCulture)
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
        
        Friend Shared ReadOnly Property ParticipantX() As String
            Get
                Return ResourceManager.GetString("ParticipantX", resourceCulture)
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
        
        Friend Shared ReadOnly Property PListNotLocated() As String
            Get
                Return ResourceManager.GetString("PListNotLocated", resourceCulture)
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
        
        Friend Shared ReadOnly Property PollingClosed() As String
            Get
                Return ResourceManager.GetString("PollingClosed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PollingOpen() As String
            Get
                Return ResourceManager.GetString("PollingOpen", resourceCulture)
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
        
        Friend Shared ReadOnly Property Questions() As String
            Get
                Return ResourceManager.GetString("Questions", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RegistrationMakePermanent() As String
            Get
                Return ResourceManager.GetString("RegistrationMakePermanent", resourceCulture)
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
        
        Friend Shared ReadOnly Property SelectSession() As String
            Get
                Return ResourceManager.GetString("SelectSession", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SelfPacedNotLoadedMessage() As String
            Get
                Return ResourceManager.GetString("SelfPacedNotLoadedMessage", resourceCulture)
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
        
        Friend Shared ReadOnly Property ShowingResults() As String
            Get
                Return ResourceManager.GetString("ShowingResults", resourceCulture)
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
        
        Friend Shared ReadOnly Property SlideViewedEvent() As String
            Get
                Return ResourceManager.GetString("SlideViewedEvent", resourceCulture)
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
        
        Friend Shared ReadOnly Property StartingPolling() As String
            Get
                Return ResourceManager.GetString("StartingPolling", resourceCulture)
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
        
        Friend Shared ReadOnly Property Unknown() As String
            Get
                Return ResourceManager.GetString("Unknown", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UnknownCommand() As String
            Get
                Return ResourceManager.GetString("UnknownCommand", resourceCulture)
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
        
        Friend Shared ReadOnly Property XofY() As String
            Get
                Return ResourceManager.GetString("XofY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Yes() As String
            Get
                Return ResourceManager.GetString("Yes", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
