' The LMS steps and descriptor contracts the adapters, the LMS dialog and the descriptor classes use.
Namespace LMS.API

    ''' <summary>The dialog step an adapter asks for (DisplayStep) and steps back from.</summary>
    Public Enum LMSStep
        Login
        SelectLMS
        Authenticate
        SelectLMSTask
        SelectCourse
        UploadSessions
        ExportTest
        TestExported
        Acuity_SelectTest
        Igor_SelectTest
    End Enum

    Public Interface ILMSDescriptor
        Property Description As String
        Property Id As String
        Property Service As String
        Property Name As String
        Property Version As String
        Property UserName As String
        Property Password As String
        Property URL As String
        Property CanChangeURL As Boolean
        Property LanguageID As String
        Property ShowPreview As Boolean
        Property AllowInvalidSSL As Boolean
    End Interface

    Public Interface ILMSReportDescriptor
        Property EmailFrom As String
        Property EmailHeader As String
        Property EmailFooter As String
    End Interface

End Namespace

''' <summary>The LMS dialog that is open, if any.</summary>
Friend Module LMSCommon
    Friend m_ofrmLMS As frmNewLMS
End Module
