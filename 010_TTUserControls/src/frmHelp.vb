' Shows a section of a user guide PDF that is embedded in this assembly as a manifest resource.
' Callers use the shared DisplayHelp with an eHelpType; it builds a form through the private
' constructor and calls LoadHelp. LoadHelp maps the type to a section name and passes the resource
' stream and that name to the PDF viewer control. The window is shown only when loading succeeds;
' otherwise the form is disposed without being shown.
Imports System.Threading
Imports RENRENO
Imports PdfViewer4WinNet

Public Class frmHelp

    ''' <summary>
    ''' Identifies the screen that help is requested from. LoadHelp maps each value to a guide
    ''' section, and some values share a section.
    ''' </summary>
    Enum eHelpType
        None
        Polling
        SessionEditor
        QuestionListEditor
        Content
        Standards
        Manage_CourseSelected
        Manage_SpecialCourseSelected
        Manage_SessionSelected
        Manage_NothingSelected
        ResultsManager
        Reports
        [ParticipantLists]
        Anywhere
        SelfPaced
        [PowerPoint]
    End Enum

    Const kTitle = "DraleZa Help"
    Const kHelpDoc = "DraleZa User Guide.pdf"

    ''' <summary>
    ''' Section names handed to the viewer. They do not always equal the enum names; for example,
    ''' ParticipantLists maps to "ParticipantListEditor".
    ''' </summary>
    Const kPollingHelp = "Polling"
    Const kSessionEditorHelp = "SessionEditor"
    Const kQuestionListEditorHelp = "QuestionListEditor"
    Const kContentHelp = "Content"
    Const kStandardsHelp = "Standards"
    Const kResultsManagerHelp = "ResultsManager"
    Const kParticipantListsHelp = "ParticipantListEditor"
    Const kSessionsHelp = "SessionManagement"
    Const kReportingHelp = "Reports"
    Const kAnywhereHelp = "Anywhere"
    Const kSelfPacedHelp = "SelfPaced"
    Public Const kPowerPointHelp = "PowerPoint"

    Private m_HelpType As eHelpType = eHelpType.None

    ''' <summary>
    ''' Private, so help windows are created only through DisplayHelp.
    ''' </summary>
    Private Sub New(Optional ByVal helpType As eHelpType = eHelpType.None)

        ' This call is required by the designer.
        InitializeComponent()

        m_HelpType = helpType
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Returns True only when the viewer reports that it loaded the guide.
    ''' </summary>
    Public Function LoadHelp() As Boolean
        Dim helpSection As String = Nothing
        ' Several screens share one guide section. eHelpType.None matches no case and leaves
        ' helpSection Nothing.
        Select Case m_HelpType
            Case eHelpType.Polling
                helpSection = kPollingHelp
            Case eHelpType.SessionEditor
                helpSection = kSessionEditorHelp
            Case eHelpType.QuestionListEditor
                helpSection = kQuestionListEditorHelp
            Case eHelpType.Content
                helpSection = kContentHelp
            Case eHelpType.Standards
                helpSection = kStandardsHelp
            Case eHelpType.Manage_CourseSelected
                helpSection = kResultsManagerHelp
            Case eHelpType.Manage_SpecialCourseSelected
                helpSection = kParticipantListsHelp
            Case eHelpType.Manage_SessionSelected
                helpSection = kSessionsHelp
            Case eHelpType.Manage_NothingSelected
                helpSection = kSessionsHelp
            Case eHelpType.ResultsManager
                helpSection = kResultsManagerHelp
            Case eHelpType.Reports
                helpSection = kReportingHelp
            Case eHelpType.[ParticipantLists]
                helpSection = kParticipantListsHelp
            Case eHelpType.Anywhere
                helpSection = kAnywhereHelp
            Case eHelpType.SelfPaced
                helpSection = kSelfPacedHelp
            Case eHelpType.PowerPoint
                helpSection = kPowerPointHelp
        End Select

        Dim helpStream As IO.Stream
        ' The resource name is the root namespace plus the file name. GetManifestResourceStream
        ' returns Nothing when no resource has that name.
        helpStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("TTUserControls." & kHelpDoc)
        ' helpSection names the section of the guide to open.
        Dim loaded As Boolean = pdfViewer.LoadPDF(helpStream, helpSection)
        ' On failure the stream is disposed here. On success it stays open, because the viewer was
        ' given it.
        If Not loaded AndAlso helpStream IsNot Nothing Then
            helpStream.Dispose()
        End If
        Return loaded

    End Function

    Public Shared Sub DisplayHelp(Optional ByVal helpType As eHelpType = eHelpType.None)
        Dim newForm As New frmHelp(helpType)

        If newForm.LoadHelp() Then
            ' Setting TopMost True and then False brings the new window to the front when it
            ' opens, without keeping it above other windows.
            newForm.TopMost = True
            newForm.Show()
            newForm.TopMost = False
        Else
            ' A form whose guide failed to load is released without being shown.
            newForm.Dispose()
        End If
    End Sub

End Class
