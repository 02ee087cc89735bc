Namespace LMS.API

    ''' <summary>
    ''' Fixed set of tasks, each pairing a display label with a Type value; because the constructor
    ''' is private, the shared fields below are the only instances that exist.
    ''' </summary>
    Class LMSTask

        ''' <summary>
        ''' Numbering starts at 1, so None is 1, ImportParticipantList 2 and ImportAssignments 9; a
        ''' Type variable left at its default of 0 matches no member.
        ''' </summary>
        Public Enum Type
            None = 1
            ImportParticipantList
            ExportGrades
            EmailGrades
            LookupTests
            ValidateInstitutions
            ImportTests
            ExportTests
            ImportAssignments
        End Enum

        ' The available tasks
        Public Shared ImportParticipantList As LMSTask = New LMSTask("Import Participant List", LMSTask.Type.ImportParticipantList)
        Public Shared EmailGrades As LMSTask = New LMSTask("Email Grades", LMSTask.Type.EmailGrades)
        Public Shared ExportGrades As LMSTask = New LMSTask("Export Grades", LMSTask.Type.ExportGrades)
        Public Shared LookupTests As LMSTask = New LMSTask("Lookup Tests", LMSTask.Type.LookupTests)
        Public Shared ImportTests As LMSTask = New LMSTask("Import Tests", LMSTask.Type.ImportTests)
        Public Shared ExportTests As LMSTask = New LMSTask("Export Tests", LMSTask.Type.ExportTests)
        Public Shared ValidateInstitutions As LMSTask = New LMSTask("Validate Institutions", LMSTask.Type.ValidateInstitutions)
        Public Shared cun As Object

        ''' <summary>
        ''' Builds a new list on every call, so callers may change it without touching the shared
        ''' fields; it holds three of the shared tasks, in the order import participant list, email
        ''' grades, export grades.
        ''' </summary>
        Public Shared Function AllTasks() As List(Of LMSTask)
            Return New List(Of LMSTask) From {ImportParticipantList, EmailGrades, ExportGrades}
        End Function

        Private _name As String

        ''' <summary>
        ''' Starts as None, but the constructor assigns it on every construction.
        ''' </summary>
        Private _type As LMSTask.Type = LMSTask.Type.None

        Private Sub New(ByVal sName As String, ByVal tType As LMSTask.Type)
            _name = sName
            _type = tType
        End Sub

        ''' <summary>
        ''' Read-only, so each shared task keeps the label given at construction.
        ''' </summary>
        Public ReadOnly Property name() As String
            Get
                Return _name
            End Get
        End Property


        Public ReadOnly Property TaskType() As LMSTask.Type
            Get
                Return _type
            End Get
        End Property

    End Class
End Namespace
