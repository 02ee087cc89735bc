Namespace LMS.API
    Class LMSGradebookDescriptor
        Public Property EntryName() As String
        ''' <summary>
        ''' MaximumValue is held as a String, so nothing here parses it or checks its range.
        ''' </summary>
        Public Property MaximumValue() As String
        Public Property EntryID() As String
        ''' <summary>
        ''' Both flags start as False, so a new descriptor leaves them off unless the caller sets
        ''' them.
        ''' </summary>
        Public Property OverrideExisting() As Boolean = False
        Public Property IgnoreNonResponders() As Boolean = False
    End Class
End Namespace
