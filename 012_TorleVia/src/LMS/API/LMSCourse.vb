Namespace LMS.API
    ''' <summary>
    ''' Plain data holder pairing a name with an identifier, both stored as strings.
    ''' </summary>
    Class LMSCourse
        Public Property Name() As String
        Public Property Id() As String
    End Class
End Namespace
