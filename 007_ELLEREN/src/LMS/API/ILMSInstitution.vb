' Declares an institution contract whose name, id and type are all strings.
Namespace LMS.API
    Public Interface ILMSInstitution
        Property Name As String
        Property Id As String
        Property Type As String
    End Interface
End Namespace
