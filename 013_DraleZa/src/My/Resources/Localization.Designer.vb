Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class Localization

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
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DraleZa.Localization", GetType(Localization).Assembly)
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
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property _000Percent() As String
            Get
                Return ResourceManager.GetString("000Percent", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _00Percent() As String
            Get
                Return ResourceManager.GetString("00Percent", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _0Percent() As String
            Get
                Return ResourceManager.GetString("0Percent", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _Auto() As String
            Get
                Return ResourceManager.GetString("Auto", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _Continue() As String
            Get
                Return ResourceManager.GetString("Continue", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _Date() As String
            Get
                Return ResourceManager.GetString("Date", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _Delete() As String
            Get
                Return ResourceManager.GetString("_Delete", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutX() As String
            Get
                Return ResourceManager.GetString("AboutX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActionDescription() As String
            Get
                Return ResourceManager.GetString("ActionDescription", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Add() As String
            Get
                Return ResourceManager.GetString("Add", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddedToFolderX() As String
            Get
                Return ResourceManager.GetString("AddedToFolderX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddedToNewY() As String
            Get
                Return ResourceManager.GetString("AddedToNewY", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddedToY() As String
            Get
                Return ResourceManager.GetString("AddedToY", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddMergedPrompt() As String
            Get
                Return ResourceManager.GetString("AddMergedPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddNewAnswerText() As String
            Get
                Return ResourceManager.GetString("AddNewAnswerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddNewMatchText() As String
            Get
                Return ResourceManager.GetString("AddNewMatchText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddSessionPrompt() As String
            Get
                Return ResourceManager.GetString("AddSessionPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddVersion() As String
            Get
                Return ResourceManager.GetString("AddVersion", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AfterPolling() As String
            Get
                Return ResourceManager.GetString("AfterPolling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllParticipants() As String
            Get
                Return ResourceManager.GetString("AllParticipants", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllPictures() As String
            Get
                Return ResourceManager.GetString("AllPictures", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllVersions() As String
            Get
                Return ResourceManager.GetString("AllVersions", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AlwaysPrompt() As String
            Get
                Return ResourceManager.GetString("AlwaysPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AnalyticsMessage() As String
            Get
                Return ResourceManager.GetString("AnalyticsMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AnswerNow() As String
            Get
                Return ResourceManager.GetString("AnswerNow", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AnswerText() As String
            Get
                Return ResourceManager.GetString("AnswerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AnywhereDescription() As String
            Get
                Return ResourceManager.GetString("AnywhereDescription", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AnywherePolling() As String
            Get
                Return ResourceManager.GetString("AnywherePolling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArchiveFailed() As String
            Get
                Return ResourceManager.GetString("ArchiveFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArchiveRestoreCourseAndSessionExists() As String
            Get
                Return ResourceManager.GetString("ArchiveRestoreCourseAndSessionExists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArchiveRestoreCourseExists() As String
            Get
                Return ResourceManager.GetString("ArchiveRestoreCourseExists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArchiveRestoreSessionExists() As String
            Get
                Return ResourceManager.GetString("ArchiveRestoreSessionExists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArchiveSuccess_0() As String
            Get
                Return ResourceManager.GetString("ArchiveSuccess_0", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArchiveSuccess_1() As String
            Get
                Return ResourceManager.GetString("ArchiveSuccess_1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ArchiveSuccess_2() As String
            Get
                Return ResourceManager.GetString("ArchiveSuccess_2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AssignDeviceID() As String
            Get
                Return ResourceManager.GetString("AssignDeviceID", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AssignDeviceIDPrompt() As String
            Get
                Return ResourceManager.GetString("AssignDeviceIDPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AttendancePoints() As String
            Get
                Return ResourceManager.GetString("AttendancePoints", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoDetect() As String
            Get
                Return ResourceManager.GetString("AutoDetect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AverageScoreX() As String
            Get
                Return ResourceManager.GetString("AverageScoreX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BarChart2D() As String
            Get
                Return ResourceManager.GetString("BarChart2D", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BarChart3d() As String
            Get
                Return ResourceManager.GetString("BarChart3d", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BracketedNone() As String
            Get
                Return ResourceManager.GetString("BracketedNone", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Bullets() As String
            Get
                Return ResourceManager.GetString("Bullets", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Cancel() As String
            Get
                Return ResourceManager.GetString("Cancel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Canceled() As String
            Get
                Return ResourceManager.GetString("Canceled", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Cancelling() As String
            Get
                Return ResourceManager.GetString("Cancelling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotFindPowerPointPrompt() As String
            Get
                Return ResourceManager.GetString("CannotFindPowerPointPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotOpenWhilePolling() As String
            Get
                Return ResourceManager.GetString("CannotOpenWhilePolling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChannelHighWarning() As String
            Get
                Return ResourceManager.GetString("ChannelHighWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChartForX() As String
            Get
                Return ResourceManager.GetString("ChartForX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingUpdates() As String
            Get
                Return ResourceManager.GetString("CheckingUpdates", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChooseExportDirectory() As String
            Get
                Return ResourceManager.GetString("ChooseExportDirectory", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChooseParticipant() As String
            Get
                Return ResourceManager.GetString("ChooseParticipant", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickToConnect() As String
            Get
                Return ResourceManager.GetString("ClickToConnect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClockCountdown() As String
            Get
                Return ResourceManager.GetString("ClockCountdown", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Close() As String
            Get
                Return ResourceManager.GetString("Close", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CloseOpenParticipantLists() As String
            Get
                Return ResourceManager.GetString("CloseOpenParticipantLists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CloseOpenQuestionLists() As String
            Get
                Return ResourceManager.GetString("CloseOpenQuestionLists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Closing() As String
            Get
                Return ResourceManager.GetString("Closing", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Connections() As String
            Get
                Return ResourceManager.GetString("Connections", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContentNotFound() As String
            Get
                Return ResourceManager.GetString("ContentNotFound", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContentOverSelfPacedLimits() As String
            Get
                Return ResourceManager.GetString("ContentOverSelfPacedLimits", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContinueToSelfPaced() As String
            Get
                Return ResourceManager.GetString("ContinueToSelfPaced", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConvertedToXAddedToFolderY() As String
            Get
                Return ResourceManager.GetString("ConvertedToXAddedToFolderY", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConvertedX() As String
            Get
                Return ResourceManager.GetString("ConvertedX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConvertedXAddedToY() As String
            Get
                Return ResourceManager.GetString("ConvertedXAddedToY", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyandAddPrompt() As String
            Get
                Return ResourceManager.GetString("CopyandAddPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyandImportPrompt() As String
            Get
                Return ResourceManager.GetString("CopyandImportPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyrightNotice() As String
            Get
                Return ResourceManager.GetString("CopyrightNotice", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CorrectAnswers() As String
            Get
                Return ResourceManager.GetString("CorrectAnswers", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CorrectScheme() As String
            Get
                Return ResourceManager.GetString("CorrectScheme", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateList() As String
            Get
                Return ResourceManager.GetString("CreateList", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatePList() As String
            Get
                Return ResourceManager.GetString("CreatePList", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVExportDeviceIDHeader() As String
            Get
                Return ResourceManager.GetString("CSVExportDeviceIDHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVExportFirstName() As String
            Get
                Return ResourceManager.GetString("CSVExportFirstName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVExportLastName() As String
            Get
                Return ResourceManager.GetString("CSVExportLastName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVExportUserID() As String
            Get
                Return ResourceManager.GetString("CSVExportUserID", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFiles() As String
            Get
                Return ResourceManager.GetString("CSVFiles", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Cumulative() As String
            Get
                Return ResourceManager.GetString("Cumulative", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentVersionX() As String
            Get
                Return ResourceManager.GetString("CurrentVersionX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DateCreatedX() As String
            Get
                Return ResourceManager.GetString("DateCreatedX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultAnswerText() As String
            Get
                Return ResourceManager.GetString("DefaultAnswerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultMatchText() As String
            Get
                Return ResourceManager.GetString("DefaultMatchText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultPListName() As String
            Get
                Return ResourceManager.GetString("DefaultPListName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefinedScheme() As String
            Get
                Return ResourceManager.GetString("DefinedScheme", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteAllRemoved() As String
            Get
                Return ResourceManager.GetString("DeleteAllRemoved", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteAllRemovedWarning() As String
            Get
                Return ResourceManager.GetString("DeleteAllRemovedWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteFolder() As String
            Get
                Return ResourceManager.GetString("DeleteFolder", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteManualConfirm() As String
            Get
                Return ResourceManager.GetString("DeleteManualConfirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteParticipant() As String
            Get
                Return ResourceManager.GetString("DeleteParticipant", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletePresentation() As String
            Get
                Return ResourceManager.GetString("DeletePresentation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteQuestionList() As String
            Get
                Return ResourceManager.GetString("DeleteQuestionList", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteRemovedWarning() As String
            Get
                Return ResourceManager.GetString("DeleteRemovedWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteVersion() As String
            Get
                Return ResourceManager.GetString("DeleteVersion", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteVersion_UniqueQuestions_Confirm() As String
            Get
                Return ResourceManager.GetString("DeleteVersion_UniqueQuestions_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteVersionConfirmation() As String
            Get
                Return ResourceManager.GetString("DeleteVersionConfirmation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceAssignmentSuccess() As String
            Get
                Return ResourceManager.GetString("DeviceAssignmentSuccess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceID() As String
            Get
                Return ResourceManager.GetString("DeviceID", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceIdAlreadyAssigned() As String
            Get
                Return ResourceManager.GetString("DeviceIdAlreadyAssigned", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceIdInUse() As String
            Get
                Return ResourceManager.GetString("DeviceIdInUse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceIDRegistered() As String
            Get
                Return ResourceManager.GetString("DeviceIDRegistered", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceIDX() As String
            Get
                Return ResourceManager.GetString("DeviceIDX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceIDXNotAdded() As String
            Get
                Return ResourceManager.GetString("DeviceIDXNotAdded", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceRegisteredToX() As String
            Get
                Return ResourceManager.GetString("DeviceRegisteredToX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Devices() As String
            Get
                Return ResourceManager.GetString("Devices", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryDNE() As String
            Get
                Return ResourceManager.GetString("DirectoryDNE", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DiscardChanges() As String
            Get
                Return ResourceManager.GetString("DiscardChanges", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DiskRemovalMessage() As String
            Get
                Return ResourceManager.GetString("DiskRemovalMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DistributedPieChart() As String
            Get
                Return ResourceManager.GetString("DistributedPieChart", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoughnutChart() As String
            Get
                Return ResourceManager.GetString("DoughnutChart", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingUpdate() As String
            Get
                Return ResourceManager.GetString("DownloadingUpdate", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuringPolling() As String
            Get
                Return ResourceManager.GetString("DuringPolling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditPresentation() As String
            Get
                Return ResourceManager.GetString("EditPresentation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditQuestionList() As String
            Get
                Return ResourceManager.GetString("EditQuestionList", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditShortcut() As String
            Get
                Return ResourceManager.GetString("EditShortcut", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditVersionX() As String
            Get
                Return ResourceManager.GetString("EditVersionX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditWindowOpen() As String
            Get
                Return ResourceManager.GetString("EditWindowOpen", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterExtractPath() As String
            Get
                Return ResourceManager.GetString("EnterExtractPath", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterQuestionText() As String
            Get
                Return ResourceManager.GetString("EnterQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorExportingParticipants() As String
            Get
                Return ResourceManager.GetString("ErrorExportingParticipants", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorNotImported() As String
            Get
                Return ResourceManager.GetString("ErrorNotImported", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorOpeningFile() As String
            Get
                Return ResourceManager.GetString("ErrorOpeningFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorWhileExporting() As String
            Get
                Return ResourceManager.GetString("ErrorWhileExporting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Export_MissingParticipantData() As String
            Get
                Return ResourceManager.GetString("Export_MissingParticipantData", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Export_NoParticipants() As String
            Get
                Return ResourceManager.GetString("Export_NoParticipants", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Export_NotDatawise() As String
            Get
                Return ResourceManager.GetString("Export_NotDatawise", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Export_NoValidParticipants() As String
            Get
                Return ResourceManager.GetString("Export_NoValidParticipants", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Export_NoValidSession() As String
            Get
                Return ResourceManager.GetString("Export_NoValidSession", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingListErrorMessage() As String
            Get
                Return ResourceManager.GetString("ExportingListErrorMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedExport_CheckPermissions() As String
            Get
                Return ResourceManager.GetString("FailedExport_CheckPermissions", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedReadX() As String
            Get
                Return ResourceManager.GetString("FailedReadX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FalseText() As String
            Get
                Return ResourceManager.GetString("FalseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileAlreadyExists() As String
            Get
                Return ResourceManager.GetString("FileAlreadyExists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileConversionPrompt() As String
            Get
                Return ResourceManager.GetString("FileConversionPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileDNE() As String
            Get
                Return ResourceManager.GetString("FileDNE", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileExists_OverwritePrompt() As String
            Get
                Return ResourceManager.GetString("FileExists_OverwritePrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileInUse() As String
            Get
                Return ResourceManager.GetString("FileInUse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Filename() As String
            Get
                Return ResourceManager.GetString("Filename", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileNotFound() As String
            Get
                Return ResourceManager.GetString("FileNotFound", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileNotFoundAtLocation() As String
            Get
                Return ResourceManager.GetString("FileNotFoundAtLocation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileXExists_Overwrite() As String
            Get
                Return ResourceManager.GetString("FileXExists_Overwrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Folder_DeleteConfirm() As String
            Get
                Return ResourceManager.GetString("Folder_DeleteConfirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FolderExists() As String
            Get
                Return ResourceManager.GetString("FolderExists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FolderName() As String
            Get
                Return ResourceManager.GetString("FolderName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FontWarning() As String
            Get
                Return ResourceManager.GetString("FontWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GemstoneCountdown() As String
            Get
                Return ResourceManager.GetString("GemstoneCountdown", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GenericFileFilter() As String
            Get
                Return ResourceManager.GetString("GenericFileFilter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Grid_NonResponse() As String
            Get
                Return ResourceManager.GetString("Grid_NonResponse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Grid_Response() As String
            Get
                Return ResourceManager.GetString("Grid_Response", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Grid_Table() As String
            Get
                Return ResourceManager.GetString("Grid_Table", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GridDisplayBoth() As String
            Get
                Return ResourceManager.GetString("GridDisplayBoth", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GridDisplayDeviceId() As String
            Get
                Return ResourceManager.GetString("GridDisplayDeviceId", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GridDisplayName() As String
            Get
                Return ResourceManager.GetString("GridDisplayName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HorizontalChart() As String
            Get
                Return ResourceManager.GetString("HorizontalChart", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportComplete() As String
            Get
                Return ResourceManager.GetString("ImportComplete", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportFailed() As String
            Get
                Return ResourceManager.GetString("ImportFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportingContent() As String
            Get
                Return ResourceManager.GetString("ImportingContent", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportingQuestions() As String
            Get
                Return ResourceManager.GetString("ImportingQuestions", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportingSessions() As String
            Get
                Return ResourceManager.GetString("ImportingSessions", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportSummary() As String
            Get
                Return ResourceManager.GetString("ImportSummary", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidContentFile() As String
            Get
                Return ResourceManager.GetString("InvalidContentFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidQTIFile() As String
            Get
                Return ResourceManager.GetString("InvalidQTIFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidShortcutKey() As String
            Get
                Return ResourceManager.GetString("InvalidShortcutKey", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IR() As String
            Get
                Return ResourceManager.GetString("IR", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IRReceiverFound() As String
            Get
                Return ResourceManager.GetString("IRReceiverFound", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JavaFileNotLocated() As String
            Get
                Return ResourceManager.GetString("JavaFileNotLocated", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LanguageRestartMessage() As String
            Get
                Return ResourceManager.GetString("LanguageRestartMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LanguageX() As String
            Get
                Return ResourceManager.GetString("LanguageX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LaunchErrorCannotCreate() As String
            Get
                Return ResourceManager.GetString("LaunchErrorCannotCreate", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LeaveFiles() As String
            Get
                Return ResourceManager.GetString("LeaveFiles", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LetterCountdown() As String
            Get
                Return ResourceManager.GetString("LetterCountdown", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingResults() As String
            Get
                Return ResourceManager.GetString("LoadingResults", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingSessions() As String
            Get
                Return ResourceManager.GetString("LoadingSessions", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadingStandards() As String
            Get
                Return ResourceManager.GetString("LoadingStandards", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LockReceiverChannels() As String
            Get
                Return ResourceManager.GetString("LockReceiverChannels", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MakeAnonymous() As String
            Get
                Return ResourceManager.GetString("MakeAnonymous", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Manual() As String
            Get
                Return ResourceManager.GetString("Manual", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MarkCorrectAW() As String
            Get
                Return ResourceManager.GetString("MarkCorrectAW", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MasterVersion() As String
            Get
                Return ResourceManager.GetString("MasterVersion", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaxColon() As String
            Get
                Return ResourceManager.GetString("MaxColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaxiumumPointsX() As String
            Get
                Return ResourceManager.GetString("MaxiumumPointsX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MergedSessionFileName() As String
            Get
                Return ResourceManager.GetString("MergedSessionFileName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MergeFailed_SessionXMissing() As String
            Get
                Return ResourceManager.GetString("MergeFailed_SessionXMissing", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MinColon() As String
            Get
                Return ResourceManager.GetString("MinColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MissingClientWYC() As String
            Get
                Return ResourceManager.GetString("MissingClientWYC", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MissingQuestionListOrReceiver() As String
            Get
                Return ResourceManager.GetString("MissingQuestionListOrReceiver", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property mnuAdd_Header() As String
            Get
                Return ResourceManager.GetString("mnuAdd_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property mnuCreateArchive_Header() As String
            Get
                Return ResourceManager.GetString("mnuCreateArchive_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property mnuDelete_Header() As String
            Get
                Return ResourceManager.GetString("mnuDelete_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property mnuDeleteCourse_Header() As String
            Get
                Return ResourceManager.GetString("mnuDeleteCourse_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property mnuDuplicate_Header() As String
            Get
                Return ResourceManager.GetString("mnuDuplicate_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property mnuEdit_Header() As String
            Get
                Return ResourceManager.GetString("mnuEdit_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property mnuExpand_Header() As String
            Get
                Return ResourceManager.GetString("mnuExpand_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property mnuExport_Header() As String
            Get
                Return ResourceManager.GetString("mnuExport_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property mnuExtract_Header() As String
            Get
                Return ResourceManager.GetString("mnuExtract_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property mnuMove_Header() As String
            Get
                Return ResourceManager.GetString("mnuMove_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property mnuPaste_Header() As String
            Get
                Return ResourceManager.GetString("mnuPaste_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveFilesToDirectory() As String
            Get
                Return ResourceManager.GetString("MoveFilesToDirectory", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveToAnonymous() As String
            Get
                Return ResourceManager.GetString("MoveToAnonymous", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveToAnonymousWarning() As String
            Get
                Return ResourceManager.GetString("MoveToAnonymousWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NA() As String
            Get
                Return ResourceManager.GetString("NA", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString("Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NameBlank() As String
            Get
                Return ResourceManager.GetString("NameBlank", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NameColon() As String
            Get
                Return ResourceManager.GetString("NameColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NameRequired() As String
            Get
                Return ResourceManager.GetString("NameRequired", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewFolder() As String
            Get
                Return ResourceManager.GetString("NewFolder", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewVersionX() As String
            Get
                Return ResourceManager.GetString("NewVersionX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoCorrect() As String
            Get
                Return ResourceManager.GetString("NoCorrect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property None() As String
            Get
                Return ResourceManager.GetString("None", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoQuestionsSelectedForImport() As String
            Get
                Return ResourceManager.GetString("NoQuestionsSelectedForImport", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoQuestionsToPoll() As String
            Get
                Return ResourceManager.GetString("NoQuestionsToPoll", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoReceiver() As String
            Get
                Return ResourceManager.GetString("NoReceiver", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSessionsFound() As String
            Get
                Return ResourceManager.GetString("NoSessionsFound", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotLicensedWarning() As String
            Get
                Return ResourceManager.GetString("NotLicensedWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotValidSelfPaced() As String
            Get
                Return ResourceManager.GetString("NotValidSelfPaced", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoUpdates() As String
            Get
                Return ResourceManager.GetString("NoUpdates", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoValidQuestions() As String
            Get
                Return ResourceManager.GetString("NoValidQuestions", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumColumnsX() As String
            Get
                Return ResourceManager.GetString("NumColumnsX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumParticipantsX() As String
            Get
                Return ResourceManager.GetString("NumParticipantsX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumQuestionsX() As String
            Get
                Return ResourceManager.GetString("NumQuestionsX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumRespondersX() As String
            Get
                Return ResourceManager.GetString("NumRespondersX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Off() As String
            Get
                Return ResourceManager.GetString("Off", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OffsetChart() As String
            Get
                Return ResourceManager.GetString("OffsetChart", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OK() As String
            Get
                Return ResourceManager.GetString("OK", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OneChoice() As String
            Get
                Return ResourceManager.GetString("OneChoice", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenFileDetected() As String
            Get
                Return ResourceManager.GetString("OpenFileDetected", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningPowerPointPolling() As String
            Get
                Return ResourceManager.GetString("OpeningPowerPointPolling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OutputDirectoryDNE() As String
            Get
                Return ResourceManager.GetString("OutputDirectoryDNE", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Overview() As String
            Get
                Return ResourceManager.GetString("Overview", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ParticipantList() As String
            Get
                Return ResourceManager.GetString("ParticipantList", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ParticipantListFile() As String
            Get
                Return ResourceManager.GetString("ParticipantListFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ParticipantLists() As String
            Get
                Return ResourceManager.GetString("ParticipantLists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Participants() As String
            Get
                Return ResourceManager.GetString("Participants", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ParticipantSessionView() As String
            Get
                Return ResourceManager.GetString("ParticipantSessionView", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ParticipantView() As String
            Get
                Return ResourceManager.GetString("ParticipantView", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Percentage() As String
            Get
                Return ResourceManager.GetString("Percentage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PerformancePoints() As String
            Get
                Return ResourceManager.GetString("PerformancePoints", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PerformanceRangeAndUp() As String
            Get
                Return ResourceManager.GetString("PerformanceRangeAndUp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PerformanceRangeToX() As String
            Get
                Return ResourceManager.GetString("PerformanceRangeToX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Pie3DChart() As String
            Get
                Return ResourceManager.GetString("Pie3DChart", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PList_CharactersNotPermitted() As String
            Get
                Return ResourceManager.GetString("PList_CharactersNotPermitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PList_Delete() As String
            Get
                Return ResourceManager.GetString("PList_Delete", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PList_DeleteConfirm() As String
            Get
                Return ResourceManager.GetString("PList_DeleteConfirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PList_MovedOrDeleted() As String
            Get
                Return ResourceManager.GetString("PList_MovedOrDeleted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PList_SelectOne() As String
            Get
                Return ResourceManager.GetString("PList_SelectOne", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PowerPointAlreadyOpenPrompt() As String
            Get
                Return ResourceManager.GetString("PowerPointAlreadyOpenPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PowerPointPolling() As String
            Get
                Return ResourceManager.GetString("PowerPointPolling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PowerPointPresentationsRequirePowerPoint() As String
            Get
                Return ResourceManager.GetString("PowerPointPresentationsRequirePowerPoint", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PowerPointRequired() As String
            Get
                Return ResourceManager.GetString("PowerPointRequired", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PowerPointScheme() As String
            Get
                Return ResourceManager.GetString("PowerPointScheme", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Presentation_DeleteConfirm() As String
            Get
                Return ResourceManager.GetString("Presentation_DeleteConfirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PresentationOverview() As String
            Get
                Return ResourceManager.GetString("PresentationOverview", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PromptBevel() As String
            Get
                Return ResourceManager.GetString("PromptBevel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PromptExplosion() As String
            Get
                Return ResourceManager.GetString("PromptExplosion", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PromptMarquis() As String
            Get
                Return ResourceManager.GetString("PromptMarquis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PromptSpeech() As String
            Get
                Return ResourceManager.GetString("PromptSpeech", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QT_Demo() As String
            Get
                Return ResourceManager.GetString("QT_Demo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QT_Essay() As String
            Get
                Return ResourceManager.GetString("QT_Essay", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QT_M2M() As String
            Get
                Return ResourceManager.GetString("QT_M2M", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QT_Matching() As String
            Get
                Return ResourceManager.GetString("QT_Matching", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QT_MultiChoice() As String
            Get
                Return ResourceManager.GetString("QT_MultiChoice", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QT_Numeric() As String
            Get
                Return ResourceManager.GetString("QT_Numeric", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QT_Priority() As String
            Get
                Return ResourceManager.GetString("QT_Priority", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QT_Short() As String
            Get
                Return ResourceManager.GetString("QT_Short", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QT_TrueFalse() As String
            Get
                Return ResourceManager.GetString("QT_TrueFalse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionCountX() As String
            Get
                Return ResourceManager.GetString("QuestionCountX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionList() As String
            Get
                Return ResourceManager.GetString("QuestionList", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionList_CannotFindFile() As String
            Get
                Return ResourceManager.GetString("QuestionList_CannotFindFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionList_DeleteConfirm() As String
            Get
                Return ResourceManager.GetString("QuestionList_DeleteConfirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionList_DifferentPointsWarning() As String
            Get
                Return ResourceManager.GetString("QuestionList_DifferentPointsWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionList_Exists() As String
            Get
                Return ResourceManager.GetString("QuestionList_Exists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionList_NameExists() As String
            Get
                Return ResourceManager.GetString("QuestionList_NameExists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionList_NameRequired() As String
            Get
                Return ResourceManager.GetString("QuestionList_NameRequired", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionList_NoItems() As String
            Get
                Return ResourceManager.GetString("QuestionList_NoItems", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionList_NoQuestions() As String
            Get
                Return ResourceManager.GetString("QuestionList_NoQuestions", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionListImport() As String
            Get
                Return ResourceManager.GetString("QuestionListImport", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionListName_CharactersNotPermitted() As String
            Get
                Return ResourceManager.GetString("QuestionListName_CharactersNotPermitted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionListOverview() As String
            Get
                Return ResourceManager.GetString("QuestionListOverview", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionLists() As String
            Get
                Return ResourceManager.GetString("QuestionLists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuestionListSizeMessage() As String
            Get
                Return ResourceManager.GetString("QuestionListSizeMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RangeX() As String
            Get
                Return ResourceManager.GetString("RangeX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RCAW_XSessionsDetected() As String
            Get
                Return ResourceManager.GetString("RCAW_XSessionsDetected", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadOnlyQuestionListsNotEditable() As String
            Get
                Return ResourceManager.GetString("ReadOnlyQuestionListsNotEditable", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReceiverDisplay() As String
            Get
                Return ResourceManager.GetString("ReceiverDisplay", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveDeviceAndGradeEntriesPrompt() As String
            Get
                Return ResourceManager.GetString("RemoveDeviceAndGradeEntriesPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveDeviceOnly() As String
            Get
                Return ResourceManager.GetString("RemoveDeviceOnly", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovedParticipants() As String
            Get
                Return ResourceManager.GetString("RemovedParticipants", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovedParticipantView() As String
            Get
                Return ResourceManager.GetString("RemovedParticipantView", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveSessionPrompt() As String
            Get
                Return ResourceManager.GetString("RemoveSessionPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenamedXAddedToFolderY() As String
            Get
                Return ResourceManager.GetString("RenamedXAddedToFolderY", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameXAddedToNewY() As String
            Get
                Return ResourceManager.GetString("RenameXAddedToNewY", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameXAddedToY() As String
            Get
                Return ResourceManager.GetString("RenameXAddedToY", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RepollPP() As String
            Get
                Return ResourceManager.GetString("RepollPP", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Report() As String
            Get
                Return ResourceManager.GetString("Report", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequiredClearId() As String
            Get
                Return ResourceManager.GetString("RequiredClearId", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequiredDefaultId() As String
            Get
                Return ResourceManager.GetString("RequiredDefaultId", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Reset() As String
            Get
                Return ResourceManager.GetString("Reset", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetAllPrompt() As String
            Get
                Return ResourceManager.GetString("ResetAllPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetPreferences() As String
            Get
                Return ResourceManager.GetString("ResetPreferences", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetX() As String
            Get
                Return ResourceManager.GetString("ResetX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResponseCount() As String
            Get
                Return ResourceManager.GetString("ResponseCount", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Responses() As String
            Get
                Return ResourceManager.GetString("Responses", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResponsesOnlyChart() As String
            Get
                Return ResourceManager.GetString("ResponsesOnlyChart", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestartDraleZaBeforePowerPoint() As String
            Get
                Return ResourceManager.GetString("RestartDraleZaBeforePowerPoint", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreFailed() As String
            Get
                Return ResourceManager.GetString("RestoreFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreFailedMessage() As String
            Get
                Return ResourceManager.GetString("RestoreFailedMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoringName() As String
            Get
                Return ResourceManager.GetString("RestoringName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RM_BenchmarkPerformance() As String
            Get
                Return ResourceManager.GetString("RM_BenchmarkPerformance", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RM_Percent() As String
            Get
                Return ResourceManager.GetString("RM_Percent", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RM_PerformanceScale() As String
            Get
                Return ResourceManager.GetString("RM_PerformanceScale", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RM_PossibleAttendance() As String
            Get
                Return ResourceManager.GetString("RM_PossibleAttendance", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RM_PossiblePerformance() As String
            Get
                Return ResourceManager.GetString("RM_PossiblePerformance", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RM_TotalAttendance() As String
            Get
                Return ResourceManager.GetString("RM_TotalAttendance", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RM_TotalPerformance() As String
            Get
                Return ResourceManager.GetString("RM_TotalPerformance", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RM_TotalPoints() As String
            Get
                Return ResourceManager.GetString("RM_TotalPoints", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RM_TotalPointsPossible() As String
            Get
                Return ResourceManager.GetString("RM_TotalPointsPossible", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Save() As String
            Get
                Return ResourceManager.GetString("Save", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveBeforeClosing() As String
            Get
                Return ResourceManager.GetString("SaveBeforeClosing", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveChangesPrompt() As String
            Get
                Return ResourceManager.GetString("SaveChangesPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingResults() As String
            Get
                Return ResourceManager.GetString("SavingResults", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchemeImportSuccess() As String
            Get
                Return ResourceManager.GetString("SchemeImportSuccess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScoreXPercent() As String
            Get
                Return ResourceManager.GetString("ScoreXPercent", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScreenshotsX() As String
            Get
                Return ResourceManager.GetString("ScreenshotsX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectExtractOption() As String
            Get
                Return ResourceManager.GetString("SelectExtractOption", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectTPRXFile() As String
            Get
                Return ResourceManager.GetString("SelectTPRXFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelfPaced() As String
            Get
                Return ResourceManager.GetString("SelfPaced", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelfPacedDescription() As String
            Get
                Return ResourceManager.GetString("SelfPacedDescription", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelfPacedPolling() As String
            Get
                Return ResourceManager.GetString("SelfPacedPolling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Sesions_SelectOne() As String
            Get
                Return ResourceManager.GetString("Sesions_SelectOne", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Session() As String
            Get
                Return ResourceManager.GetString("Session", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Session_DeletedOrMoved() As String
            Get
                Return ResourceManager.GetString("Session_DeletedOrMoved", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionConvertPrompt() As String
            Get
                Return ResourceManager.GetString("SessionConvertPrompt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionExistsOutside() As String
            Get
                Return ResourceManager.GetString("SessionExistsOutside", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionName() As String
            Get
                Return ResourceManager.GetString("SessionName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionNotFound() As String
            Get
                Return ResourceManager.GetString("SessionNotFound", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionNotLocated() As String
            Get
                Return ResourceManager.GetString("SessionNotLocated", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionReadOnly() As String
            Get
                Return ResourceManager.GetString("SessionReadOnly", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Sessions() As String
            Get
                Return ResourceManager.GetString("Sessions", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetChannel() As String
            Get
                Return ResourceManager.GetString("SetChannel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetDuration() As String
            Get
                Return ResourceManager.GetString("SetDuration", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetEndTime() As String
            Get
                Return ResourceManager.GetString("SetEndTime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Shortcut() As String
            Get
                Return ResourceManager.GetString("Shortcut", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShortcutInUse() As String
            Get
                Return ResourceManager.GetString("ShortcutInUse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowCustomMsg() As String
            Get
                Return ResourceManager.GetString("ShowCustomMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowGradeBoth() As String
            Get
                Return ResourceManager.GetString("ShowGradeBoth", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowGradePercent() As String
            Get
                Return ResourceManager.GetString("ShowGradePercent", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowGradePoints() As String
            Get
                Return ResourceManager.GetString("ShowGradePoints", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowHideChartAW() As String
            Get
                Return ResourceManager.GetString("ShowHideChartAW", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowHideConnInfo() As String
            Get
                Return ResourceManager.GetString("ShowHideConnInfo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowHideGrid() As String
            Get
                Return ResourceManager.GetString("ShowHideGrid", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowHidePresentationAW() As String
            Get
                Return ResourceManager.GetString("ShowHidePresentationAW", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowPlayPauseCountdownTimer() As String
            Get
                Return ResourceManager.GetString("ShowPlayPauseCountdownTimer", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SingleScore() As String
            Get
                Return ResourceManager.GetString("SingleScore", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Skipped() As String
            Get
                Return ResourceManager.GetString("Skipped", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Software() As String
            Get
                Return ResourceManager.GetString("Software", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SquareCountdown() As String
            Get
                Return ResourceManager.GetString("SquareCountdown", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StandardsImportSuccess() As String
            Get
                Return ResourceManager.GetString("StandardsImportSuccess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Status() As String
            Get
                Return ResourceManager.GetString("Status", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Text() As String
            Get
                Return ResourceManager.GetString("Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToggleChartNumDisplay() As String
            Get
                Return ResourceManager.GetString("ToggleChartNumDisplay", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TotalPointsPossible() As String
            Get
                Return ResourceManager.GetString("TotalPointsPossible", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TPZXFilter() As String
            Get
                Return ResourceManager.GetString("TPZXFilter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TrueText() As String
            Get
                Return ResourceManager.GetString("TrueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DraleZaAddinDescription() As String
            Get
                Return ResourceManager.GetString("DraleZaAddinDescription", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DraleZaImportPListMessage() As String
            Get
                Return ResourceManager.GetString("DraleZaImportPListMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DraleZaImportQListMessage() As String
            Get
                Return ResourceManager.GetString("DraleZaImportQListMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DraleZaImportSchemeMessage() As String
            Get
                Return ResourceManager.GetString("DraleZaImportSchemeMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DraleZaImportSessionMessage() As String
            Get
                Return ResourceManager.GetString("DraleZaImportSessionMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DraleZaImportStandardsMessage() As String
            Get
                Return ResourceManager.GetString("DraleZaImportStandardsMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DraleZaOpenTemplate() As String
            Get
                Return ResourceManager.GetString("DraleZaOpenTemplate", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnabledToLaunchDraleZaAddin() As String
            Get
                Return ResourceManager.GetString("UnabledToLaunchDraleZaAddin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnableToAssignDevices() As String
            Get
                Return ResourceManager.GetString("UnableToAssignDevices", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnableToCompile() As String
            Get
                Return ResourceManager.GetString("UnableToCompile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnableToImport() As String
            Get
                Return ResourceManager.GetString("UnableToImport", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnableToSave() As String
            Get
                Return ResourceManager.GetString("UnableToSave", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnassignedDevices() As String
            Get
                Return ResourceManager.GetString("UnassignedDevices", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnassignedDeviceView() As String
            Get
                Return ResourceManager.GetString("UnassignedDeviceView", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnassignedSessionView() As String
            Get
                Return ResourceManager.GetString("UnassignedSessionView", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnknowErrorQuestionList() As String
            Get
                Return ResourceManager.GetString("UnknowErrorQuestionList", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Unknown() As String
            Get
                Return ResourceManager.GetString("Unknown", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnknownError() As String
            Get
                Return ResourceManager.GetString("UnknownError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnlockReceiverChannels() As String
            Get
                Return ResourceManager.GetString("UnlockReceiverChannels", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnsupportedFileType() As String
            Get
                Return ResourceManager.GetString("UnsupportedFileType", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Update_Checking() As String
            Get
                Return ResourceManager.GetString("Update_Checking", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Update_DownloadFail() As String
            Get
                Return ResourceManager.GetString("Update_DownloadFail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Update_Downloading() As String
            Get
                Return ResourceManager.GetString("Update_Downloading", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Update_Extracting() As String
            Get
                Return ResourceManager.GetString("Update_Extracting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Update_ServerFailure() As String
            Get
                Return ResourceManager.GetString("Update_ServerFailure", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Update_UpdateFail() As String
            Get
                Return ResourceManager.GetString("Update_UpdateFail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatedLocation() As String
            Get
                Return ResourceManager.GetString("UpdatedLocation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatePListFromSessionConfirm() As String
            Get
                Return ResourceManager.GetString("UpdatePListFromSessionConfirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserId() As String
            Get
                Return ResourceManager.GetString("UserId", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueColon() As String
            Get
                Return ResourceManager.GetString("ValueColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Version_OnlyZerosWarning() As String
            Get
                Return ResourceManager.GetString("Version_OnlyZerosWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VersionExists() As String
            Get
                Return ResourceManager.GetString("VersionExists", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VersionExistsWarning() As String
            Get
                Return ResourceManager.GetString("VersionExistsWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VersioningWarningMessage() As String
            Get
                Return ResourceManager.GetString("VersioningWarningMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Versions_NoQuestions() As String
            Get
                Return ResourceManager.GetString("Versions_NoQuestions", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VersionWarning() As String
            Get
                Return ResourceManager.GetString("VersionWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VersionX() As String
            Get
                Return ResourceManager.GetString("VersionX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Vertical() As String
            Get
                Return ResourceManager.GetString("Vertical", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property XChoices() As String
            Get
                Return ResourceManager.GetString("XChoices", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property XMatches() As String
            Get
                Return ResourceManager.GetString("XMatches", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property XNewSessionFilesDetected() As String
            Get
                Return ResourceManager.GetString("XNewSessionFilesDetected", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property XofX() As String
            Get
                Return ResourceManager.GetString("XofX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property XPercent() As String
            Get
                Return ResourceManager.GetString("XPercent", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property XQuestionListReadOnly() As String
            Get
                Return ResourceManager.GetString("XQuestionListReadOnly", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property XQuestionListsNotEditable() As String
            Get
                Return ResourceManager.GetString("XQuestionListsNotEditable", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property XQuestionListsProhibited() As String
            Get
                Return ResourceManager.GetString("XQuestionListsProhibited", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property XResponses() As String
            Get
                Return ResourceManager.GetString("XResponses", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property XSessionsNotEditable() As String
            Get
                Return ResourceManager.GetString("XSessionsNotEditable", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Yes() As String
            Get
                Return ResourceManager.GetString("Yes", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
