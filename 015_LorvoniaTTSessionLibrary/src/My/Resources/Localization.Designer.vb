Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  Strongly typed access to the part's Localization strings (Localization.resx beside this file).
    '''</summary>
    Friend Class Localization

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Lorvonia.TTSessionLibrary.Localization", GetType(Localization).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property ActiveLicense() As String
            Get
                Return ResourceManager.GetString("ActiveLicense", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Anonymous() As String
            Get
                Return ResourceManager.GetString("Anonymous", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AnonymousHasQuestion() As String
            Get
                Return ResourceManager.GetString("AnonymousHasQuestion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AnonymousSays() As String
            Get
                Return ResourceManager.GetString("AnonymousSays", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AttendanceCanceled() As String
            Get
                Return ResourceManager.GetString("AttendanceCanceled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AttendanceClosed() As String
            Get
                Return ResourceManager.GetString("AttendanceClosed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AttendanceName() As String
            Get
                Return ResourceManager.GetString("AttendanceName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AttendanceOpened() As String
            Get
                Return ResourceManager.GetString("AttendanceOpened", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BadDeviceId() As String
            Get
                Return ResourceManager.GetString("BadDeviceId", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BadFeedback() As String
            Get
                Return ResourceManager.GetString("BadFeedback", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BadResponse() As String
            Get
                Return ResourceManager.GetString("BadResponse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BadUserInformation() As String
            Get
                Return ResourceManager.GetString("BadUserInformation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Correct() As String
            Get
                Return ResourceManager.GetString("Correct", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DemographicGroupSpecifier() As String
            Get
                Return ResourceManager.GetString("DemographicGroupSpecifier", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceIdHeader() As String
            Get
                Return ResourceManager.GetString("DeviceIdHeader", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceIdQuestion() As String
            Get
                Return ResourceManager.GetString("DeviceIdQuestion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceIdSays() As String
            Get
                Return ResourceManager.GetString("DeviceIdSays", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceIdSeperator() As String
            Get
                Return ResourceManager.GetString("DeviceIdSeperator", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceTypeAndroid() As String
            Get
                Return ResourceManager.GetString("DeviceTypeAndroid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceTypeiOS() As String
            Get
                Return ResourceManager.GetString("DeviceTypeiOS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceTypeUnknown() As String
            Get
                Return ResourceManager.GetString("DeviceTypeUnknown", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceTypeWeb() As String
            Get
                Return ResourceManager.GetString("DeviceTypeWeb", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisplayAcceptableMinAndMax() As String
            Get
                Return ResourceManager.GetString("DisplayAcceptableMinAndMax", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisplayMinAndMax() As String
            Get
                Return ResourceManager.GetString("DisplayMinAndMax", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisplayName() As String
            Get
                Return ResourceManager.GetString("DisplayName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DuplicateAnswerTextSpecifier() As String
            Get
                Return ResourceManager.GetString("DuplicateAnswerTextSpecifier", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmailHeader() As String
            Get
                Return ResourceManager.GetString("EmailHeader", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmptyAnswerText() As String
            Get
                Return ResourceManager.GetString("EmptyAnswerText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmptyMatchText() As String
            Get
                Return ResourceManager.GetString("EmptyMatchText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmptyQuestionText() As String
            Get
                Return ResourceManager.GetString("EmptyQuestionText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExitedSession() As String
            Get
                Return ResourceManager.GetString("ExitedSession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Expiration() As String
            Get
                Return ResourceManager.GetString("Expiration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FalseText() As String
            Get
                Return ResourceManager.GetString("FalseText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileNotSupported() As String
            Get
                Return ResourceManager.GetString("FileNotSupported", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FirstNameHeader() As String
            Get
                Return ResourceManager.GetString("FirstNameHeader", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImageFiles() As String
            Get
                Return ResourceManager.GetString("ImageFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InactiveLicense() As String
            Get
                Return ResourceManager.GetString("InactiveLicense", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Incorrect() As String
            Get
                Return ResourceManager.GetString("Incorrect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IndividualToAllMessage() As String
            Get
                Return ResourceManager.GetString("IndividualToAllMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IndividualToPresenterMessage() As String
            Get
                Return ResourceManager.GetString("IndividualToPresenterMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InitialPointsHeader() As String
            Get
                Return ResourceManager.GetString("InitialPointsHeader", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property KeywordSeperator() As String
            Get
                Return ResourceManager.GetString("KeywordSeperator", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LastNameHeader() As String
            Get
                Return ResourceManager.GetString("LastNameHeader", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LeftApp() As String
            Get
                Return ResourceManager.GetString("LeftApp", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicenseStatus() As String
            Get
                Return ResourceManager.GetString("LicenseStatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LMS_ID() As String
            Get
                Return ResourceManager.GetString("LMS_ID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LMS_Username() As String
            Get
                Return ResourceManager.GetString("LMS_Username", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MasterVersionName() As String
            Get
                Return ResourceManager.GetString("MasterVersionName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MergedSessionFileName() As String
            Get
                Return ResourceManager.GetString("MergedSessionFileName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Other() As String
            Get
                Return ResourceManager.GetString("Other", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantDeviceID() As String
            Get
                Return ResourceManager.GetString("ParticipantDeviceID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantExitedApplication() As String
            Get
                Return ResourceManager.GetString("ParticipantExitedApplication", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantJoinedSession() As String
            Get
                Return ResourceManager.GetString("ParticipantJoinedSession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantLeaderboard() As String
            Get
                Return ResourceManager.GetString("ParticipantLeaderboard", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantLeaveSession() As String
            Get
                Return ResourceManager.GetString("ParticipantLeaveSession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantLegacyDisplay() As String
            Get
                Return ResourceManager.GetString("ParticipantLegacyDisplay", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantListDemographicSpecifier() As String
            Get
                Return ResourceManager.GetString("ParticipantListDemographicSpecifier", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantLoginToTest() As String
            Get
                Return ResourceManager.GetString("ParticipantLoginToTest", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantNameAndID() As String
            Get
                Return ResourceManager.GetString("ParticipantNameAndID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantRecoveredTest() As String
            Get
                Return ResourceManager.GetString("ParticipantRecoveredTest", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantReenteredApplication() As String
            Get
                Return ResourceManager.GetString("ParticipantReenteredApplication", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantRejoinSession() As String
            Get
                Return ResourceManager.GetString("ParticipantRejoinSession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantStartedTest() As String
            Get
                Return ResourceManager.GetString("ParticipantStartedTest", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantSubmittedTest() As String
            Get
                Return ResourceManager.GetString("ParticipantSubmittedTest", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParticipantTestCleared() As String
            Get
                Return ResourceManager.GetString("ParticipantTestCleared", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PresenterToAllMessage() As String
            Get
                Return ResourceManager.GetString("PresenterToAllMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PresenterToIndividualMessage() As String
            Get
                Return ResourceManager.GetString("PresenterToIndividualMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionDemographicSpecifier() As String
            Get
                Return ResourceManager.GetString("QuestionDemographicSpecifier", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionPollingClosed() As String
            Get
                Return ResourceManager.GetString("QuestionPollingClosed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionPollingOpened() As String
            Get
                Return ResourceManager.GetString("QuestionPollingOpened", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionRemoved() As String
            Get
                Return ResourceManager.GetString("QuestionRemoved", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionRepolled() As String
            Get
                Return ResourceManager.GetString("QuestionRepolled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionTypeChoice() As String
            Get
                Return ResourceManager.GetString("QuestionTypeChoice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionTypeDemo() As String
            Get
                Return ResourceManager.GetString("QuestionTypeDemo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionTypeEssay() As String
            Get
                Return ResourceManager.GetString("QuestionTypeEssay", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionTypeM2M() As String
            Get
                Return ResourceManager.GetString("QuestionTypeM2M", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionTypeMatching() As String
            Get
                Return ResourceManager.GetString("QuestionTypeMatching", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionTypeNumeric() As String
            Get
                Return ResourceManager.GetString("QuestionTypeNumeric", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionTypePriority() As String
            Get
                Return ResourceManager.GetString("QuestionTypePriority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionTypeShort() As String
            Get
                Return ResourceManager.GetString("QuestionTypeShort", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionTypeTrue() As String
            Get
                Return ResourceManager.GetString("QuestionTypeTrue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuestionTypeUnknown() As String
            Get
                Return ResourceManager.GetString("QuestionTypeUnknown", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Responded() As String
            Get
                Return ResourceManager.GetString("Responded", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReturnedToApp() As String
            Get
                Return ResourceManager.GetString("ReturnedToApp", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SlidePollingClosed() As String
            Get
                Return ResourceManager.GetString("SlidePollingClosed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SlidePollingOpened() As String
            Get
                Return ResourceManager.GetString("SlidePollingOpened", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SlideRepolled() As String
            Get
                Return ResourceManager.GetString("SlideRepolled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SlideShowEnded() As String
            Get
                Return ResourceManager.GetString("SlideShowEnded", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SlideShowStarted() As String
            Get
                Return ResourceManager.GetString("SlideShowStarted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SlideXViewed() As String
            Get
                Return ResourceManager.GetString("SlideXViewed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SPLoginsAccepted() As String
            Get
                Return ResourceManager.GetString("SPLoginsAccepted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SPTestEnded() As String
            Get
                Return ResourceManager.GetString("SPTestEnded", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SPTestStarted() As String
            Get
                Return ResourceManager.GetString("SPTestStarted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TeamLeaderboard() As String
            Get
                Return ResourceManager.GetString("TeamLeaderboard", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TeamMVP() As String
            Get
                Return ResourceManager.GetString("TeamMVP", resourceCulture)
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

        Friend Shared ReadOnly Property UserIdHeader() As String
            Get
                Return ResourceManager.GetString("UserIdHeader", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VersionName() As String
            Get
                Return ResourceManager.GetString("VersionName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VersionNumber() As String
            Get
                Return ResourceManager.GetString("VersionNumber", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VotingWeightHeader() As String
            Get
                Return ResourceManager.GetString("VotingWeightHeader", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XHasQuestion() As String
            Get
                Return ResourceManager.GetString("XHasQuestion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XMLParsingError() As String
            Get
                Return ResourceManager.GetString("XMLParsingError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XSays() As String
            Get
                Return ResourceManager.GetString("XSays", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property YouSaidToAll() As String
            Get
                Return ResourceManager.GetString("YouSaidToAll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property YouSaidToDeviceX() As String
            Get
                Return ResourceManager.GetString("YouSaidToDeviceX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property YouSaidToX() As String
            Get
                Return ResourceManager.GetString("YouSaidToX", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
