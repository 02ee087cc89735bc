Namespace LMS.API
    ''' <summary>
    ''' Carries only a name and an identifier, each a String, with no validation.
    ''' </summary>
    Class LMSInstitution
        Public Property Name() As String
        Public Property Id() As String
    End Class
End Namespace
