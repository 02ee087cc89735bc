Namespace LMS.API
    Class LMSStudent
        Public Property FirstName() As String
        Public Property LastName() As String
        Public Property DeviceId() As String
        ''' <summary>
        ''' Score is kept as a String, so no numeric parsing or range check happens here.
        ''' </summary>
        Public Property Score() As String
        Public Property Id() As String
    End Class
End Namespace
