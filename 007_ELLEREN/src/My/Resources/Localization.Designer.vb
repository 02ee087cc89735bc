Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Localization
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New()
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ELLEREN.Localization", GetType(Localization).Assembly)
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
        
        Friend Shared ReadOnly Property BrowserSSOFailure() As String
            Get
                Return ResourceManager.GetString("BrowserSSOFailure", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CANVAS_DELAY_NOTIFICATION() As String
            Get
                Return ResourceManager.GetString("CANVAS_DELAY_NOTIFICATION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CommunicationErrorAlertMessage() As String
            Get
                Return ResourceManager.GetString("CommunicationErrorAlertMessage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CommunicationErrorAlertTitle() As String
            Get
                Return ResourceManager.GetString("CommunicationErrorAlertTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Connect() As String
            Get
                Return ResourceManager.GetString("Connect", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConnectFailInvalidPList() As String
            Get
                Return ResourceManager.GetString("ConnectFailInvalidPList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EMAIL_INDIVIDUAL_RESULT() As String
            Get
                Return ResourceManager.GetString("EMAIL_INDIVIDUAL_RESULT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EXPORT_SESSION_SUCCESSFUL() As String
            Get
                Return ResourceManager.GetString("EXPORT_SESSION_SUCCESSFUL", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EXPORT_SESSION_SUCCESSFUL_EXCEPT() As String
            Get
                Return ResourceManager.GetString("EXPORT_SESSION_SUCCESSFUL_EXCEPT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ExportToIntegration() As String
            Get
                Return ResourceManager.GetString("ExportToIntegration", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GradesUploaded() As String
            Get
                Return ResourceManager.GetString("GradesUploaded", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GradeUpload_NoDataWarning() As String
            Get
                Return ResourceManager.GetString("GradeUpload_NoDataWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GradeUploadFailure() As String
            Get
                Return ResourceManager.GetString("GradeUploadFailure", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IMPORT_PARTICIPANT_SUCCESSFUL() As String
            Get
                Return ResourceManager.GetString("IMPORT_PARTICIPANT_SUCCESSFUL", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property INVALID_EMAILID() As String
            Get
                Return ResourceManager.GetString("INVALID_EMAILID", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property InvalidPList() As String
            Get
                Return ResourceManager.GetString("InvalidPList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LDAP_INCORRECT_INFO() As String
            Get
                Return ResourceManager.GetString("LDAP_INCORRECT_INFO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMS_Cancel() As String
            Get
                Return ResourceManager.GetString("LMS_Cancel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMS_Close() As String
            Get
                Return ResourceManager.GetString("LMS_Close", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMS_ConnectLost() As String
            Get
                Return ResourceManager.GetString("LMS_ConnectLost", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMS_ConnectToIntegration() As String
            Get
                Return ResourceManager.GetString("LMS_ConnectToIntegration", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMS_Export() As String
            Get
                Return ResourceManager.GetString("LMS_Export", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMS_ImportParticipantList() As String
            Get
                Return ResourceManager.GetString("LMS_ImportParticipantList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMS_InsufficentPrivs_WRT() As String
            Get
                Return ResourceManager.GetString("LMS_InsufficentPrivs_WRT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMS_NOT_INTEGRATED() As String
            Get
                Return ResourceManager.GetString("LMS_NOT_INTEGRATED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMS_PleaseSelectLMS() As String
            Get
                Return ResourceManager.GetString("LMS_PleaseSelectLMS", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMS_Session() As String
            Get
                Return ResourceManager.GetString("LMS_Session", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMS_UpdateList() As String
            Get
                Return ResourceManager.GetString("LMS_UpdateList", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMS_UpdateWithIntegration() As String
            Get
                Return ResourceManager.GetString("LMS_UpdateWithIntegration", resourceCulture)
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
        
        Friend Shared ReadOnly Property LMSServices_UnableConnectExport() As String
            Get
                Return ResourceManager.GetString("LMSServices_UnableConnectExport", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMSServices_UnableGetCourses() As String
            Get
                Return ResourceManager.GetString("LMSServices_UnableGetCourses", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMSServices_UnableGetInst() As String
            Get
                Return ResourceManager.GetString("LMSServices_UnableGetInst", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMSServices_UnableLogin() As String
            Get
                Return ResourceManager.GetString("LMSServices_UnableLogin", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMSServices_UnableToExport() As String
            Get
                Return ResourceManager.GetString("LMSServices_UnableToExport", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LMSServices_UnableToImport() As String
            Get
                Return ResourceManager.GetString("LMSServices_UnableToImport", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LOGIN_FAILED() As String
            Get
                Return ResourceManager.GetString("LOGIN_FAILED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LOGIN_FAILED_WRT() As String
            Get
                Return ResourceManager.GetString("LOGIN_FAILED_WRT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NO_CONNECTION_FOR_UPDATE() As String
            Get
                Return ResourceManager.GetString("NO_CONNECTION_FOR_UPDATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NO_COURSE() As String
            Get
                Return ResourceManager.GetString("NO_COURSE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NO_COURSE_SELECTED() As String
            Get
                Return ResourceManager.GetString("NO_COURSE_SELECTED", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NO_COURSES() As String
            Get
                Return ResourceManager.GetString("NO_COURSES", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NO_EMAILID() As String
            Get
                Return ResourceManager.GetString("NO_EMAILID", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NO_INSTITUTE_NAME() As String
            Get
                Return ResourceManager.GetString("NO_INSTITUTE_NAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NO_LDAP() As String
            Get
                Return ResourceManager.GetString("NO_LDAP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NO_PERMISSION_FOR_EXPORT() As String
            Get
                Return ResourceManager.GetString("NO_PERMISSION_FOR_EXPORT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoDataAvailable() As String
            Get
                Return ResourceManager.GetString("NoDataAvailable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoDistrictTestInfo() As String
            Get
                Return ResourceManager.GetString("NoDistrictTestInfo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoParticipantListsAlertMessage() As String
            Get
                Return ResourceManager.GetString("NoParticipantListsAlertMessage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NoParticipantListsAlertTitle() As String
            Get
                Return ResourceManager.GetString("NoParticipantListsAlertTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PasswordFailedAlertMessage() As String
            Get
                Return ResourceManager.GetString("PasswordFailedAlertMessage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PasswordFailedAlertTitle() As String
            Get
                Return ResourceManager.GetString("PasswordFailedAlertTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RegistrationServerErrorAlertMessage() As String
            Get
                Return ResourceManager.GetString("RegistrationServerErrorAlertMessage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property RegistrationServerErrorAlertTitle() As String
            Get
                Return ResourceManager.GetString("RegistrationServerErrorAlertTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SESSION_EXPORT_MESSAGE() As String
            Get
                Return ResourceManager.GetString("SESSION_EXPORT_MESSAGE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SESSION_EXPORT_OVERRIDABLE() As String
            Get
                Return ResourceManager.GetString("SESSION_EXPORT_OVERRIDABLE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Test() As String
            Get
                Return ResourceManager.GetString("Test", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TotalParticipation() As String
            Get
                Return ResourceManager.GetString("TotalParticipation", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TotalPerformance() As String
            Get
                Return ResourceManager.GetString("TotalPerformance", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TotalPoints() As String
            Get
                Return ResourceManager.GetString("TotalPoints", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UnableConnect_WRT() As String
            Get
                Return ResourceManager.GetString("UnableConnect_WRT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UnlicensedParticipantInfo() As String
            Get
                Return ResourceManager.GetString("UnlicensedParticipantInfo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UnlicensedParticipantsAlternateWarning() As String
            Get
                Return ResourceManager.GetString("UnlicensedParticipantsAlternateWarning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UPDATE_PARTICIPANT() As String
            Get
                Return ResourceManager.GetString("UPDATE_PARTICIPANT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Update_Participant_Fail() As String
            Get
                Return ResourceManager.GetString("Update_Participant_Fail", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Update_Participant_Success() As String
            Get
                Return ResourceManager.GetString("Update_Participant_Success", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Update_Participant_Success_NoUpdate() As String
            Get
                Return ResourceManager.GetString("Update_Participant_Success_NoUpdate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UpdateCompleted() As String
            Get
                Return ResourceManager.GetString("UpdateCompleted", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UploadingGrades() As String
            Get
                Return ResourceManager.GetString("UploadingGrades", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property UploadOfX() As String
            Get
                Return ResourceManager.GetString("UploadOfX", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
